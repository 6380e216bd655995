' Puts the version text into the vers label when the About page loads; the page does nothing else.
Imports System.Data.OleDb
Imports System.threading

Public Partial Class About
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        vers.Text = "Регистрация документов организации 4.6 версия MS SQL (Web клиент)"

    End Sub

End Class
