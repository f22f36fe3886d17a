' Builds a minimal ASP.NET page whose head rendering also ends the visitor's session.
' FrameworkInitialize assembles the control tree in order: opening markup, a head holding an empty
' title, body markup, an empty form, and closing markup. The head is drawn through a render
' delegate. That delegate writes the title, runs a version query over OLE DB using the configured
' connection string, then clears and abandons the session and expires the session and auth
' cookies. All of this runs during every render of the page.
Imports System.Data.OleDb
Imports System.Configuration

Namespace ASP
Public Class default_aspx
    Inherits KeepAlive._default
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared flag so only the first construction computes the file dependencies.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Wrapped dependency on default.aspx, built once in the constructor and attached to each page
    ''' instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/default.aspx"
        If (default_aspx.__initialized = False) Then
            Dim dependencies() As String
            ReDim dependencies(0)
            dependencies(0) = "~/default.aspx"
            default_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            default_aspx.__initialized = True
        End If
    End Sub

    ''' <summary>
    ''' False stops handlers such as Page_Load from being wired up automatically by name.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
        Dim __ctrl As System.Web.UI.HtmlControls.HtmlTitle
        __ctrl = New System.Web.UI.HtmlControls.HtmlTitle()
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
        Dim __ctrl As System.Web.UI.HtmlControls.HtmlHead
        __ctrl = New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim __ctrl1 As System.Web.UI.HtmlControls.HtmlTitle
        __ctrl1 = Me.__BuildControl__control3()
        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(__ctrl1)
        ' The delegate takes over rendering of the head's children, so anything inside the head
        ' appears only if __Render__control2 writes it.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__Render__control2))
        Return __ctrl
    End Function

    Private Sub __Render__control2(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' Controls(0) is the title added in __BuildControl__control2; without this call the title
        ' would not be output.
        parameterContainer.Controls(0).RenderControl(__w)

        ' The provider is prepended to the configured value, which supplies the remaining
        ' connection settings. If opening or querying throws, the exception leaves the render
        ' before the session is ended.
        Using objConnection As OleDbConnection = New OleDbConnection("Provider=MSOLEDBSQL;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)

            objConnection.Open()
            Dim strSQL As String = "SELECT Version, BuildNo FROM [SystemSettings]"
            Using oleDbCommand As New OleDbCommand(strSQL, objConnection)

                Using oleDbDataReader As OleDbDataReader = oleDbCommand.ExecuteReader
                    If oleDbDataReader.HasRows = True Then
                        ' Rows are read and no values are kept, so the query only checks that it
                        ' succeeds.
                        While oleDbDataReader.Read()
                        End While
                    End If
                End Using
            End Using
        End Using

        ' The session is abandoned here, in the middle of rendering, so the logout happens on
        ' every view of this page.
        Me.Session.Clear()
        Me.Session.Abandon()
        Me.Session.RemoveAll()

        ' The cookie is only expired when the request carried it. Its expiry is set twenty months
        ' in the past so the browser deletes it.
        If Request.Cookies("ASP.NET_SessionId") IsNot Nothing Then
            Response.Cookies("ASP.NET_SessionId").Value = String.Empty
            Response.Cookies("ASP.NET_SessionId").Expires = DateTime.Now.AddMonths(-20)
        End If
        If Request.Cookies("AuthToken") IsNot Nothing Then
            Response.Cookies("AuthToken").Value = String.Empty
            Response.Cookies("AuthToken").Expires = DateTime.Now.AddMonths(-20)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim __ctrl As System.Web.UI.HtmlControls.HtmlForm
        __ctrl = New System.Web.UI.HtmlControls.HtmlForm()
        ' The form is also stored in the inherited form1 field so base-class code can reach it.
        Me.form1 = __ctrl
        __ctrl.ID = "form1"
        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        <div>" & vbCrLf & "        </div>" & vbCrLf & "    "))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As default_aspx)
        ' Children are added in document order, and that order becomes render order.
        Me.InitializeCulture()
        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        Dim __ctrl1 As System.Web.UI.HtmlControls.HtmlHead
        __ctrl1 = Me.__BuildControl__control2()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        Dim __ctrl2 As System.Web.UI.HtmlControls.HtmlForm
        __ctrl2 = Me.__BuildControlform1()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        ' The control tree is built only after base initialisation, and request validation runs
        ' last.
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(default_aspx.__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' Fixed hash code the framework uses to identify this compiled page type.
        Return -1616687229
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
