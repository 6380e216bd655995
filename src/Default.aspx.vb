Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Web.SessionState
Imports System.Web.HttpApplication
Imports System.Web.Routing
Imports System.Web.Security
Imports System.Data.OleDb
Imports Npgsql

Partial Public Class _Default
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''vers элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "vers".
    '''</remarks>
    Protected WithEvents vers As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Panel10 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel10".
    '''</remarks>
    Protected WithEvents Panel10 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''A1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "A1".
    '''</remarks>
    Protected WithEvents A1 As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''loginLink элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "loginLink".
    '''</remarks>
    Protected WithEvents loginLink As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Panel1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel1".
    '''</remarks>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''DropDownList1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "DropDownList1".
    '''</remarks>
    Protected WithEvents DropDownList1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DropDownList3 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "DropDownList3".
    '''</remarks>
    Protected WithEvents DropDownList3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DropDownList2 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "DropDownList2".
    '''</remarks>
    Protected WithEvents DropDownList2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TextBox1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "TextBox1".
    '''</remarks>
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Button22 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button22".
    '''</remarks>
    Protected WithEvents Button22 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SqlDataSource4 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource4".
    '''</remarks>
    Protected WithEvents SqlDataSource4 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''GridView1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView1".
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource1".
    '''</remarks>
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''GridView2 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView2".
    '''</remarks>
    Protected WithEvents GridView2 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource2 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource2".
    '''</remarks>
    Protected WithEvents SqlDataSource2 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''GridView3 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView3".
    '''</remarks>
    Protected WithEvents GridView3 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource3 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource3".
    '''</remarks>
    Protected WithEvents SqlDataSource3 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Panel3 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel3".
    '''</remarks>
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Nomervx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nomervx".
    '''</remarks>
    Protected WithEvents Nomervx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datvx".
    '''</remarks>
    Protected WithEvents Datvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nositvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nositvx".
    '''</remarks>
    Protected WithEvents Nositvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tipvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Tipvx".
    '''</remarks>
    Protected WithEvents Tipvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Otprvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Otprvx".
    '''</remarks>
    Protected WithEvents Otprvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nishvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nishvx".
    '''</remarks>
    Protected WithEvents Nishvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datishvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datishvx".
    '''</remarks>
    Protected WithEvents Datishvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Polvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Polvx".
    '''</remarks>
    Protected WithEvents Polvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop5vx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop5vx".
    '''</remarks>
    Protected WithEvents Dop5vx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Temavx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Temavx".
    '''</remarks>
    Protected WithEvents Temavx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop6vx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop6vx".
    '''</remarks>
    Protected WithEvents Dop6vx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dapovx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dapovx".
    '''</remarks>
    Protected WithEvents Dapovx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dresolvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dresolvx".
    '''</remarks>
    Protected WithEvents Dresolvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop4vx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop4vx".
    '''</remarks>
    Protected WithEvents Dop4vx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nashinvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nashinvx".
    '''</remarks>
    Protected WithEvents Nashinvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nashdatvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nashdatvx".
    '''</remarks>
    Protected WithEvents Nashdatvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dkkvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dkkvx".
    '''</remarks>
    Protected WithEvents Dkkvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Ktrvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Ktrvx".
    '''</remarks>
    Protected WithEvents Ktrvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Periodvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Periodvx".
    '''</remarks>
    Protected WithEvents Periodvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dsnkvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dsnkvx".
    '''</remarks>
    Protected WithEvents Dsnkvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Otmetvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Otmetvx".
    '''</remarks>
    Protected WithEvents Otmetvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Mestonahvx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Mestonahvx".
    '''</remarks>
    Protected WithEvents Mestonahvx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop1vx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop1vx".
    '''</remarks>
    Protected WithEvents Dop1vx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop2vx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop2vx".
    '''</remarks>
    Protected WithEvents Dop2vx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop3vx элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop3vx".
    '''</remarks>
    Protected WithEvents Dop3vx As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GridView12 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView12".
    '''</remarks>
    Protected WithEvents GridView12 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource13 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource13".
    '''</remarks>
    Protected WithEvents SqlDataSource13 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''GridView13 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView13".
    '''</remarks>
    Protected WithEvents GridView13 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource14 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource14".
    '''</remarks>
    Protected WithEvents SqlDataSource14 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Label1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Label1".
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button9 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button9".
    '''</remarks>
    Protected WithEvents Button9 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel7 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel7".
    '''</remarks>
    Protected WithEvents Panel7 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''GridView9 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView9".
    '''</remarks>
    Protected WithEvents GridView9 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource10 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource10".
    '''</remarks>
    Protected WithEvents SqlDataSource10 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button5 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button5".
    '''</remarks>
    Protected WithEvents Button5 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridView5 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView5".
    '''</remarks>
    Protected WithEvents GridView5 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource5 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource5".
    '''</remarks>
    Protected WithEvents SqlDataSource5 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button8 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button8".
    '''</remarks>
    Protected WithEvents Button8 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridView7 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView7".
    '''</remarks>
    Protected WithEvents GridView7 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource8 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource8".
    '''</remarks>
    Protected WithEvents SqlDataSource8 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button3 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button3".
    '''</remarks>
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel4 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel4".
    '''</remarks>
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Nomeris элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nomeris".
    '''</remarks>
    Protected WithEvents Nomeris As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datis".
    '''</remarks>
    Protected WithEvents Datis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nomvxis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nomvxis".
    '''</remarks>
    Protected WithEvents Nomvxis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datvxis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datvxis".
    '''</remarks>
    Protected WithEvents Datvxis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nositis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nositis".
    '''</remarks>
    Protected WithEvents Nositis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tipis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Tipis".
    '''</remarks>
    Protected WithEvents Tipis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Polis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Polis".
    '''</remarks>
    Protected WithEvents Polis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nvxpolis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nvxpolis".
    '''</remarks>
    Protected WithEvents Nvxpolis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dpolis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dpolis".
    '''</remarks>
    Protected WithEvents Dpolis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Otpravis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Otpravis".
    '''</remarks>
    Protected WithEvents Otpravis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Ispolis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Ispolis".
    '''</remarks>
    Protected WithEvents Ispolis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Namdokis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Namdokis".
    '''</remarks>
    Protected WithEvents Namdokis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Temais элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Temais".
    '''</remarks>
    Protected WithEvents Temais As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Mestonahis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Mestonahis".
    '''</remarks>
    Protected WithEvents Mestonahis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dskis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dskis".
    '''</remarks>
    Protected WithEvents Dskis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Konis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Konis".
    '''</remarks>
    Protected WithEvents Konis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Periodis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Periodis".
    '''</remarks>
    Protected WithEvents Periodis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datispis элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datispis".
    '''</remarks>
    Protected WithEvents Datispis As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop1is элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop1is".
    '''</remarks>
    Protected WithEvents Dop1is As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop2is элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop2is".
    '''</remarks>
    Protected WithEvents Dop2is As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop3is элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop3is".
    '''</remarks>
    Protected WithEvents Dop3is As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Label2".
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button10 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button10".
    '''</remarks>
    Protected WithEvents Button10 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel8 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel8".
    '''</remarks>
    Protected WithEvents Panel8 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''GridView10 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView10".
    '''</remarks>
    Protected WithEvents GridView10 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource11 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource11".
    '''</remarks>
    Protected WithEvents SqlDataSource11 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button6 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button6".
    '''</remarks>
    Protected WithEvents Button6 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridView4 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView4".
    '''</remarks>
    Protected WithEvents GridView4 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource6 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource6".
    '''</remarks>
    Protected WithEvents SqlDataSource6 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button1 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button1".
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel5 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel5".
    '''</remarks>
    Protected WithEvents Panel5 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Nomervnu элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nomervnu".
    '''</remarks>
    Protected WithEvents Nomervnu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datvnu элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datvnu".
    '''</remarks>
    Protected WithEvents Datvnu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dopnomvnu элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dopnomvnu".
    '''</remarks>
    Protected WithEvents Dopnomvnu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tipvnu элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Tipvnu".
    '''</remarks>
    Protected WithEvents Tipvnu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Polvnu элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Polvnu".
    '''</remarks>
    Protected WithEvents Polvnu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Rasprvnu элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Rasprvnu".
    '''</remarks>
    Protected WithEvents Rasprvnu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Otpravvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Otpravvn".
    '''</remarks>
    Protected WithEvents Otpravvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Ispolvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Ispolvn".
    '''</remarks>
    Protected WithEvents Ispolvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dapovn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dapovn".
    '''</remarks>
    Protected WithEvents Dapovn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Nositvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Nositvn".
    '''</remarks>
    Protected WithEvents Nositvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Temavn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Temavn".
    '''</remarks>
    Protected WithEvents Temavn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Mestonahvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Mestonahvn".
    '''</remarks>
    Protected WithEvents Mestonahvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dskvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dskvn".
    '''</remarks>
    Protected WithEvents Dskvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Konvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Konvn".
    '''</remarks>
    Protected WithEvents Konvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Periodvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Periodvn".
    '''</remarks>
    Protected WithEvents Periodvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Datispvn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Datispvn".
    '''</remarks>
    Protected WithEvents Datispvn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop1vn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop1vn".
    '''</remarks>
    Protected WithEvents Dop1vn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop2vn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop2vn".
    '''</remarks>
    Protected WithEvents Dop2vn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Dop3vn элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Dop3vn".
    '''</remarks>
    Protected WithEvents Dop3vn As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GridView14 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView14".
    '''</remarks>
    Protected WithEvents GridView14 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource15 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource15".
    '''</remarks>
    Protected WithEvents SqlDataSource15 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''GridView15 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView15".
    '''</remarks>
    Protected WithEvents GridView15 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource16 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource16".
    '''</remarks>
    Protected WithEvents SqlDataSource16 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Label3 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Label3".
    '''</remarks>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button11 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button11".
    '''</remarks>
    Protected WithEvents Button11 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel9 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel9".
    '''</remarks>
    Protected WithEvents Panel9 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''GridView11 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView11".
    '''</remarks>
    Protected WithEvents GridView11 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource12 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource12".
    '''</remarks>
    Protected WithEvents SqlDataSource12 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button7 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button7".
    '''</remarks>
    Protected WithEvents Button7 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridView6 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView6".
    '''</remarks>
    Protected WithEvents GridView6 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource7 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource7".
    '''</remarks>
    Protected WithEvents SqlDataSource7 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button2 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button2".
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridView8 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "GridView8".
    '''</remarks>
    Protected WithEvents GridView8 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''SqlDataSource9 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "SqlDataSource9".
    '''</remarks>
    Protected WithEvents SqlDataSource9 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Button4 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Button4".
    '''</remarks>
    Protected WithEvents Button4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel6 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel6".
    '''</remarks>
    Protected WithEvents Panel6 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Panel2 элемент управления.
    '''</summary>
    '''<remarks>
    '''Автоматически создаваемое поле.
    '''Изменение размещения объявления "Panel2".
    '''</remarks>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' Like every field here, this starts as False at the start of each request, whatever it held
    ''' when the last response was sent. Code that reads it before setting it on the current request
    ''' always sees False.
    ''' </summary>
    Dim viv As Boolean
    ''' <summary>
    ''' This also starts as False on every request and is not kept between postbacks. Any value it
    ''' must carry across round trips has to be stored again in ViewState or Session and read back
    ''' on the next request.
    ''' </summary>
    Dim IspolYes As Boolean


    ''' <summary>
    ''' This starts as Nothing on every request, not as an empty string. The VB = operator treats
    ''' Nothing and "" as equal, but calling a String member such as Length or Trim on Nothing
    ''' throws NullReferenceException. String.IsNullOrEmpty handles both cases.
    ''' </summary>
    Dim searchtext As String
    ''' <summary>
    ''' This starts at 0 on every request. Decimal arithmetic is exact for base-ten fractions: 0.1D
    ''' + 0.2D gives exactly 0.3D, where Double gives 0.30000000000000004. A result beyond
    ''' Decimal.MaxValue, about 7.9E+28, throws OverflowException instead of wrapping round.
    ''' </summary>
    Dim nono As Decimal

    ''' <summary>
    ''' The page framework compiles the markup into its own class, derives it from this one, and
    ''' calls this parameterless constructor for every request. It therefore has to stay Public and
    ''' take no arguments. If a constructor with parameters replaced it, the derived page class
    ''' would no longer compile.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
