Partial Public Class About

    '''<summary>
    '''vers элемент управления.
    '''</summary>
    Protected WithEvents vers As Global.System.Web.UI.WebControls.Label
End Class
