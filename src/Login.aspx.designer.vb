Partial Public Class Login

    '''<summary>
    '''UserName элемент управления.
    '''</summary>
    Protected WithEvents UserName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SignIn элемент управления.
    '''</summary>
    Protected WithEvents SignIn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Message элемент управления.
    '''</summary>
    Protected WithEvents Message As Global.System.Web.UI.WebControls.Label
End Class
