<%@ Page Inherits="_Default" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Panel ID="Panel10" runat="server">
            <asp:Label ID="vers" runat="server" />
        </asp:Panel>
        <asp:Panel ID="Panel1" runat="server">
            <a id="A1" runat="server" href="About.aspx">О программе</a>
            <a id="loginLink" runat="server" href="Login.aspx">Войти</a>
        </asp:Panel>
        <asp:Panel ID="Panel2" runat="server">
            <asp:DropDownList ID="DropDownList1" runat="server" AutoPostBack="true">
                <asp:ListItem>Входящие</asp:ListItem>
                <asp:ListItem>Исходящие</asp:ListItem>
                <asp:ListItem>Внутренние</asp:ListItem>
            </asp:DropDownList>
            <asp:DropDownList ID="DropDownList3" runat="server" AutoPostBack="true">
                <asp:ListItem>Все</asp:ListItem>
                <asp:ListItem>Не исполненные</asp:ListItem>
                <asp:ListItem>На контроле</asp:ListItem>
                <asp:ListItem>Исполненные</asp:ListItem>
            </asp:DropDownList>
            <asp:DropDownList ID="DropDownList2" runat="server" AutoPostBack="true"
                DataSourceID="SqlDataSource4" DataTextField="naim" DataValueField="naim" />
            <asp:TextBox ID="TextBox1" runat="server" />
            <asp:Button ID="Button22" runat="server" Text="Найти" />
            <asp:SqlDataSource ID="SqlDataSource4" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                SelectCommand="SELECT naim FROM rekv ORDER BY nn" />
            <asp:Panel ID="Panel3" runat="server">
                <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="false"
                    AllowPaging="true" AllowSorting="true" OnRowDataBound="GridView_RowDataBound"
                    OnPageIndexChanging="DtGridView_PageIndexChanging" OnSorting="DtGridView_Sorting">
                    <Columns>
                        <asp:BoundField DataField="nom" HeaderText="№" SortExpression="nom" />
                        <asp:BoundField DataField="nmestonah" HeaderText="Регистрационный номер" />
                        <asp:BoundField DataField="datt0" HeaderText="Дата регистрации" SortExpression="datt" />
                        <asp:BoundField DataField="otpr" HeaderText="Отправитель" SortExpression="otpr" />
                        <asp:BoundField DataField="tema" HeaderText="Тема" SortExpression="tema" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql" CancelSelectOnNullParameter="false"
                    SelectCommand="SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, (CASE WHEN  ( position('1' in nmestonah )&gt;0 or position('2' in nmestonah )&gt;0 or position('3' in nmestonah )&gt;0 or position('4' in nmestonah )&gt;0 or position('5' in nmestonah )&gt;0 or position('6' in nmestonah )&gt;0 or position('7' in nmestonah )&gt;0 or position('8' in nmestonah )&gt;0 or position('9' in nmestonah )&gt;0 or position('0' in nmestonah )&gt;0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vx WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))&gt;0 or position((', '||@uusa||',') in (', '||otvall1||','))&gt;0 or position((', '||@uusa||',') in (', '||otvall2||','))&gt;0 or position((', '||@uusa||',') in (', '||otvall3||','))&gt;0 or Pol= @uusa or Dop6= @uusa) ORDER BY nom DESC">
                    <SelectParameters>
                        <asp:SessionParameter Name="bassa" SessionField="baas" Type="Decimal" />
                        <asp:SessionParameter Name="uusa" SessionField="uus" Type="String" />
                        <asp:SessionParameter Name="adda" SessionField="aad" Type="String" />
                        <asp:SessionParameter Name="serch" SessionField="serr" Type="String" ConvertEmptyStringToNull="false" DefaultValue="" />
                    </SelectParameters>
                </asp:SqlDataSource>
                <asp:GridView ID="GridView2" runat="server" DataSourceID="SqlDataSource2" AutoGenerateColumns="false"
                    AllowPaging="true" AllowSorting="true" OnRowDataBound="GridView_RowDataBound"
                    OnPageIndexChanging="DtGridView_PageIndexChanging" OnSorting="DtGridView_Sorting">
                    <Columns>
                        <asp:BoundField DataField="nomis" HeaderText="№" SortExpression="nomis" />
                        <asp:BoundField DataField="nmestonah" HeaderText="Регистрационный номер" />
                        <asp:BoundField DataField="datt0" HeaderText="Дата регистрации" SortExpression="datt" />
                        <asp:BoundField DataField="pol" HeaderText="Получатель" SortExpression="pol" />
                        <asp:BoundField DataField="tema" HeaderText="Тема" SortExpression="tema" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql" CancelSelectOnNullParameter="false"
                    SelectCommand="SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )&gt;0 or position('2' in nmestonah )&gt;0 or position('3' in nmestonah )&gt;0 or position('4' in nmestonah )&gt;0 or position('5' in nmestonah )&gt;0 or position('6' in nmestonah )&gt;0 or position('7' in nmestonah )&gt;0 or position('8' in nmestonah )&gt;0 or position('9' in nmestonah )&gt;0 or position('0' in nmestonah )&gt;0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM ish WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC">
                    <SelectParameters>
                        <asp:SessionParameter Name="bassa" SessionField="baas" Type="Decimal" />
                        <asp:SessionParameter Name="uusa" SessionField="uus" Type="String" />
                        <asp:SessionParameter Name="adda" SessionField="aad" Type="String" />
                        <asp:SessionParameter Name="serch" SessionField="serr" Type="String" ConvertEmptyStringToNull="false" DefaultValue="" />
                    </SelectParameters>
                </asp:SqlDataSource>
                <asp:GridView ID="GridView3" runat="server" DataSourceID="SqlDataSource3" AutoGenerateColumns="false"
                    AllowPaging="true" AllowSorting="true" OnRowDataBound="GridView_RowDataBound"
                    OnPageIndexChanging="DtGridView_PageIndexChanging" OnSorting="DtGridView_Sorting">
                    <Columns>
                        <asp:BoundField DataField="nomis" HeaderText="№" SortExpression="nomis" />
                        <asp:BoundField DataField="nmestonah" HeaderText="Регистрационный номер" />
                        <asp:BoundField DataField="datt0" HeaderText="Дата регистрации" SortExpression="datt" />
                        <asp:BoundField DataField="ispol" HeaderText="Исполнитель" SortExpression="ispol" />
                        <asp:BoundField DataField="tema" HeaderText="Тема" SortExpression="tema" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource3" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql" CancelSelectOnNullParameter="false"
                    SelectCommand="SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, (CASE WHEN  ( position('1' in nmestonah )&gt;0 or position('2' in nmestonah )&gt;0 or position('3' in nmestonah )&gt;0 or position('4' in nmestonah )&gt;0 or position('5' in nmestonah )&gt;0 or position('6' in nmestonah )&gt;0 or position('7' in nmestonah )&gt;0 or position('8' in nmestonah )&gt;0 or position('9' in nmestonah )&gt;0 or position('0' in nmestonah )&gt;0 ) THEN to_number(nmestonah, '9999999999') ELSE to_number('0', '9999999999') END) AS nmm FROM vnu WHERE org= @bassa and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda or position((', '||@uusa||',') in (', '||otvall||','))&gt;0 or position((', '||@uusa||',') in (', '||otvall1||','))&gt;0 or position((', '||@uusa||',') in (', '||otvall2||','))&gt;0 or position((', '||@uusa||',') in (', '||otvall3||','))&gt;0 or poluch= @uusa or Otprav= @uusa or Ispol= @uusa) ORDER BY nomis DESC">
                    <SelectParameters>
                        <asp:SessionParameter Name="bassa" SessionField="baas" Type="Decimal" />
                        <asp:SessionParameter Name="uusa" SessionField="uus" Type="String" />
                        <asp:SessionParameter Name="adda" SessionField="aad" Type="String" />
                        <asp:SessionParameter Name="serch" SessionField="serr" Type="String" ConvertEmptyStringToNull="false" DefaultValue="" />
                    </SelectParameters>
                </asp:SqlDataSource>
            </asp:Panel>
            <asp:Panel ID="Panel4" runat="server" Visible="false">
                <table>
                    <tr><td>Регистрационный номер</td><td><asp:Label ID="Nomervx" runat="server" /></td></tr>
                    <tr><td>Дата регистрации</td><td><asp:Label ID="Datvx" runat="server" /></td></tr>
                    <tr><td>Вид носителя</td><td><asp:Label ID="Nositvx" runat="server" /></td></tr>
                    <tr><td>Тип документа</td><td><asp:Label ID="Tipvx" runat="server" /></td></tr>
                    <tr><td>Отправитель</td><td><asp:Label ID="Otprvx" runat="server" /></td></tr>
                    <tr><td>Исходящий номер</td><td><asp:Label ID="Nishvx" runat="server" /></td></tr>
                    <tr><td>Дата исходящего</td><td><asp:Label ID="Datishvx" runat="server" /></td></tr>
                    <tr><td>Получатель</td><td><asp:Label ID="Polvx" runat="server" /></td></tr>
                    <tr><td>Дополнительно 5</td><td><asp:Label ID="Dop5vx" runat="server" /></td></tr>
                    <tr><td>Тема</td><td><asp:Label ID="Temavx" runat="server" /></td></tr>
                    <tr><td>Дополнительно 6</td><td><asp:Label ID="Dop6vx" runat="server" /></td></tr>
                    <tr><td>Дата поступления</td><td><asp:Label ID="Dapovx" runat="server" /></td></tr>
                    <tr><td>Дата резолюции</td><td><asp:Label ID="Dresolvx" runat="server" /></td></tr>
                    <tr><td>Дополнительно 4</td><td><asp:Label ID="Dop4vx" runat="server" /></td></tr>
                    <tr><td>Наш исходящий номер</td><td><asp:Label ID="Nashinvx" runat="server" /></td></tr>
                    <tr><td>Дата нашего исходящего</td><td><asp:Label ID="Nashdatvx" runat="server" /></td></tr>
                    <tr><td>Срок контроля</td><td><asp:Label ID="Dkkvx" runat="server" /></td></tr>
                    <tr><td>На контроле</td><td><asp:Label ID="Ktrvx" runat="server" /></td></tr>
                    <tr><td>Периодичность</td><td><asp:Label ID="Periodvx" runat="server" /></td></tr>
                    <tr><td>Дата снятия с контроля</td><td><asp:Label ID="Dsnkvx" runat="server" /></td></tr>
                    <tr><td>Отметка об исполнении</td><td><asp:Label ID="Otmetvx" runat="server" /></td></tr>
                    <tr><td>Место нахождения</td><td><asp:Label ID="Mestonahvx" runat="server" /></td></tr>
                    <tr><td>Дополнительно 1</td><td><asp:Label ID="Dop1vx" runat="server" /></td></tr>
                    <tr><td>Дополнительно 2</td><td><asp:Label ID="Dop2vx" runat="server" /></td></tr>
                    <tr><td>Дополнительно 3</td><td><asp:Label ID="Dop3vx" runat="server" /></td></tr>
                </table>
                <asp:Panel ID="Panel7" runat="server">
                    <asp:Label ID="Label1" runat="server" />
                    <asp:Button ID="Button9" runat="server" OnClick="SaveFileFS9File" />
                </asp:Panel>
                <h3>Дополнительные файлы</h3>
                <asp:GridView ID="GridView9" runat="server" DataSourceID="SqlDataSource10" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundG">
                    <Columns>
                        <asp:BoundField DataField="dopn" HeaderText="№" />
                        <asp:BoundField DataField="foto1" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource10" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT dopn, foto1 FROM avxof WHERE nnreg = @nini ORDER BY dopn">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button5" runat="server" OnClick="SaveFileFS5File" Visible="false" />
                <h3>Файлы документа</h3>
                <asp:GridView ID="GridView5" runat="server" DataSourceID="SqlDataSource5" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundF">
                    <Columns>
                        <asp:BoundField DataField="dopn" HeaderText="№" />
                        <asp:BoundField DataField="put" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource5" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT dopn, put FROM fotvx WHERE nnreg = @nini ORDER BY dopn">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button8" runat="server" OnClick="SaveFileFSFile" Visible="false" />
                <h3>Приложения</h3>
                <asp:GridView ID="GridView7" runat="server" DataSourceID="SqlDataSource8" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundP">
                    <Columns>
                        <asp:BoundField DataField="nono" HeaderText="№" />
                        <asp:BoundField DataField="pdf" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource8" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT nono, pdf FROM vxpril WHERE nomm = @nini ORDER BY nono">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button3" runat="server" OnClick="SaveFileFS3File" Visible="false" />
            </asp:Panel>
            <asp:Panel ID="Panel5" runat="server" Visible="false">
                <table>
                    <tr><td>Регистрационный номер</td><td><asp:Label ID="Nomeris" runat="server" /></td></tr>
                    <tr><td>Дата регистрации</td><td><asp:Label ID="Datis" runat="server" /></td></tr>
                    <tr><td>Номер входящего</td><td><asp:Label ID="Nomvxis" runat="server" /></td></tr>
                    <tr><td>Дата входящего</td><td><asp:Label ID="Datvxis" runat="server" /></td></tr>
                    <tr><td>Вид носителя</td><td><asp:Label ID="Nositis" runat="server" /></td></tr>
                    <tr><td>Тип документа</td><td><asp:Label ID="Tipis" runat="server" /></td></tr>
                    <tr><td>Получатели</td><td><asp:Label ID="Polis" runat="server" /></td></tr>
                    <tr><td>Входящий номер получателя</td><td><asp:Label ID="Nvxpolis" runat="server" /></td></tr>
                    <tr><td>Дата получения</td><td><asp:Label ID="Dpolis" runat="server" /></td></tr>
                    <tr><td>Отправитель</td><td><asp:Label ID="Otpravis" runat="server" /></td></tr>
                    <tr><td>Исполнитель</td><td><asp:Label ID="Ispolis" runat="server" /></td></tr>
                    <tr><td>Наименование документа</td><td><asp:Label ID="Namdokis" runat="server" /></td></tr>
                    <tr><td>Тема</td><td><asp:Label ID="Temais" runat="server" /></td></tr>
                    <tr><td>Место нахождения</td><td><asp:Label ID="Mestonahis" runat="server" /></td></tr>
                    <tr><td>Срок исполнения</td><td><asp:Label ID="Dskis" runat="server" /></td></tr>
                    <tr><td>На контроле</td><td><asp:Label ID="Konis" runat="server" /></td></tr>
                    <tr><td>Периодичность</td><td><asp:Label ID="Periodis" runat="server" /></td></tr>
                    <tr><td>Дата исполнения</td><td><asp:Label ID="Datispis" runat="server" /></td></tr>
                    <tr><td>Дополнительно 1</td><td><asp:Label ID="Dop1is" runat="server" /></td></tr>
                    <tr><td>Дополнительно 2</td><td><asp:Label ID="Dop2is" runat="server" /></td></tr>
                    <tr><td>Дополнительно 3</td><td><asp:Label ID="Dop3is" runat="server" /></td></tr>
                </table>
                <asp:Panel ID="Panel8" runat="server">
                    <asp:Label ID="Label2" runat="server" />
                    <asp:Button ID="Button10" runat="server" OnClick="SaveFileFS10File" />
                </asp:Panel>
                <h3>Дополнительные файлы</h3>
                <asp:GridView ID="GridView10" runat="server" DataSourceID="SqlDataSource11" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundG">
                    <Columns>
                        <asp:BoundField DataField="dopn" HeaderText="№" />
                        <asp:BoundField DataField="foto1" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource11" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT dopn, foto1 FROM aisof WHERE nnreg = @nini ORDER BY dopn">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button6" runat="server" OnClick="SaveFileFS6File" Visible="false" />
                <h3>Файлы документа</h3>
                <asp:GridView ID="GridView4" runat="server" DataSourceID="SqlDataSource6" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundF">
                    <Columns>
                        <asp:BoundField DataField="dopn" HeaderText="№" />
                        <asp:BoundField DataField="put" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource6" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT dopn, put FROM fotis WHERE nnreg = @nini ORDER BY dopn">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button1" runat="server" OnClick="SaveFileFS1File" Visible="false" />
            </asp:Panel>
            <asp:Panel ID="Panel6" runat="server" Visible="false">
                <table>
                    <tr><td>Регистрационный номер</td><td><asp:Label ID="Nomervnu" runat="server" /></td></tr>
                    <tr><td>Дата регистрации</td><td><asp:Label ID="Datvnu" runat="server" /></td></tr>
                    <tr><td>Дополнительный номер</td><td><asp:Label ID="Dopnomvnu" runat="server" /></td></tr>
                    <tr><td>Тип документа</td><td><asp:Label ID="Tipvnu" runat="server" /></td></tr>
                    <tr><td>Получатель</td><td><asp:Label ID="Polvnu" runat="server" /></td></tr>
                    <tr><td>Рассылка</td><td><asp:Label ID="Rasprvnu" runat="server" /></td></tr>
                    <tr><td>Отправитель</td><td><asp:Label ID="Otpravvn" runat="server" /></td></tr>
                    <tr><td>Исполнитель</td><td><asp:Label ID="Ispolvn" runat="server" /></td></tr>
                    <tr><td>Дата поступления</td><td><asp:Label ID="Dapovn" runat="server" /></td></tr>
                    <tr><td>Вид носителя</td><td><asp:Label ID="Nositvn" runat="server" /></td></tr>
                    <tr><td>Тема</td><td><asp:Label ID="Temavn" runat="server" /></td></tr>
                    <tr><td>Место нахождения</td><td><asp:Label ID="Mestonahvn" runat="server" /></td></tr>
                    <tr><td>Срок исполнения</td><td><asp:Label ID="Dskvn" runat="server" /></td></tr>
                    <tr><td>На контроле</td><td><asp:Label ID="Konvn" runat="server" /></td></tr>
                    <tr><td>Периодичность</td><td><asp:Label ID="Periodvn" runat="server" /></td></tr>
                    <tr><td>Дата исполнения</td><td><asp:Label ID="Datispvn" runat="server" /></td></tr>
                    <tr><td>Дополнительно 1</td><td><asp:Label ID="Dop1vn" runat="server" /></td></tr>
                    <tr><td>Дополнительно 2</td><td><asp:Label ID="Dop2vn" runat="server" /></td></tr>
                    <tr><td>Дополнительно 3</td><td><asp:Label ID="Dop3vn" runat="server" /></td></tr>
                </table>
                <asp:Panel ID="Panel9" runat="server">
                    <asp:Label ID="Label3" runat="server" />
                    <asp:Button ID="Button11" runat="server" OnClick="SaveFileFS11File" />
                </asp:Panel>
                <h3>Дополнительные файлы</h3>
                <asp:GridView ID="GridView11" runat="server" DataSourceID="SqlDataSource12" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundG">
                    <Columns>
                        <asp:BoundField DataField="dopn" HeaderText="№" />
                        <asp:BoundField DataField="foto1" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource12" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT dopn, foto1 FROM avnof WHERE nnreg = @nini ORDER BY dopn">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button7" runat="server" OnClick="SaveFileFS7File" Visible="false" />
                <h3>Файлы документа</h3>
                <asp:GridView ID="GridView6" runat="server" DataSourceID="SqlDataSource7" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundF">
                    <Columns>
                        <asp:BoundField DataField="dopn" HeaderText="№" />
                        <asp:BoundField DataField="put" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource7" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT dopn, put FROM fotvnu WHERE nnreg = @nini ORDER BY dopn">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button2" runat="server" OnClick="SaveFileFS2File" Visible="false" />
                <h3>Приложения</h3>
                <asp:GridView ID="GridView8" runat="server" DataSourceID="SqlDataSource9" AutoGenerateColumns="false" OnRowDataBound="GridView_RowDataBoundP">
                    <Columns>
                        <asp:BoundField DataField="nono" HeaderText="№" />
                        <asp:BoundField DataField="pdf" HeaderText="Файл" />
                    </Columns>
                </asp:GridView>
                <asp:SqlDataSource ID="SqlDataSource9" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>" ProviderName="Npgsql"
                    SelectCommand="SELECT nono, pdf FROM vnpril WHERE nomm = @nini ORDER BY nono">
                    <SelectParameters><asp:SessionParameter Name="nini" SessionField="nini" Type="Decimal" /></SelectParameters>
                </asp:SqlDataSource>
                <asp:Button ID="Button4" runat="server" OnClick="SaveFileFS4File" Visible="false" />
            </asp:Panel>
        </asp:Panel>
    </form>
</body>
</html>
