Namespace KeepAlive
''' <summary>
''' Web page class whose one member binds the form1 server form for event handling.
''' </summary>
Public Class _default
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
End Namespace
