' Declares part of a web page class that requires session state, with an empty constructor.
Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls

Partial Public Class eibuild
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim x1 As Integer = 0

    Public Sub New()
    End Sub

End Class
