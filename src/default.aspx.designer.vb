Option Strict On
Option Explicit On


Namespace ASP
'''<summary>
'''default_aspx class.
'''</summary>
'''<remarks>
'''Auto-generated class.
'''</remarks>
Partial Public Class default_aspx

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
End Class
End Namespace

Namespace __ASP
Friend Class FastObjectFactory_passwordstatekeepalive

    Private Sub New()
        MyBase.New()
    End Sub

    ' Fast Object Factory for System.Web.UI.Page
    Public Shared Function Create_ASP_default_aspx() As Object
        Return New ASP.default_aspx()
    End Function
End Class
End Namespace
