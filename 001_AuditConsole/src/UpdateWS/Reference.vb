Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace UpdateWS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AuditConsoleUpdateSoap", [Namespace]:="http://galnofen.com/")>  _
    Partial Public Class AuditConsoleUpdate
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for GetLatestVersionAsync, created on the first event-based call and
        ''' reused afterwards.
        ''' </summary>
        Private GetLatestVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same role as in the other client: it records whether the credential setting came from
        ''' the caller or from the automatic localhost default.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from the application setting with exactly this key name. Renaming
            ' the setting means changing this line.
            Me.Url = Global.AuditConsole.MySettings.Default.AuditConsole_UpdeateWS_AuditConsoleUpdate
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting the property marks the choice as explicit, so the next line has to reset
                ' the flag to keep it automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when moving from an automatically
                ' configured localhost endpoint to a non-local one. Any explicit credential
                ' assignment disables this.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After any caller assignment, later Url changes no longer touch credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetLatestVersionCompleted As GetLatestVersionCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://galnofen.com/GetLatestVersion", RequestNamespace:="http://galnofen.com/", ResponseNamespace:="http://galnofen.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLatestVersion() As VersionRecord
            ' Invoke returns the deserialized response parts as an array. The single return value
            ' of the wrapped response is at index 0.
            Dim results() As Object = Me.Invoke("GetLatestVersion", New Object(-1) {})
            ' The cast yields Nothing when the response carries no version element, so callers
            ' should check before reading Version.
            Return CType(results(0),VersionRecord)
        End Function
        
        '''<remarks/>
        Public Function BeginGetLatestVersion(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Must be paired with EndGetLatestVersion, which returns the record and raises any
            ' error from the call.
            Return Me.BeginInvoke("GetLatestVersion", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetLatestVersion(ByVal asyncResult As System.IAsyncResult) As VersionRecord
            ' EndInvoke raises the call's exception here. On success the record is again the first
            ' element of the results.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),VersionRecord)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLatestVersionAsync()
            Me.GetLatestVersionAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLatestVersionAsync(ByVal userState As Object)
            If (Me.GetLatestVersionOperationCompleted Is Nothing) Then
                Me.GetLatestVersionOperationCompleted = AddressOf Me.OnGetLatestVersionOperationCompleted
            End If
            ' Completion is posted to the synchronization context current when this was called, so
            ' a Windows Forms caller receives GetLatestVersionCompleted on its own thread.
            Me.InvokeAsync("GetLatestVersion", New Object(-1) {}, Me.GetLatestVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLatestVersionOperationCompleted(ByVal arg As Object)
            ' Skips building event arguments when no handler is attached to
            ' GetLatestVersionCompleted.
            If (Not (Me.GetLatestVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs
                invokeArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed along unconverted. The record is extracted only
                ' when a handler reads Result.
                RaiseEvent GetLatestVersionCompleted(Me, New GetLatestVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URI with host localhost, case-insensitive, and port
        ''' 1024 or higher. Nothing or String.Empty returns False. A non-absolute string throws from
        ''' the Uri constructor.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri
            wsUri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://galnofen.com/")>  _
    Partial Public Class VersionRecord
        
        ''' <summary>
        ''' Both fields are plain strings exactly as the service sent them. Nothing here parses or
        ''' compares versions or dates.
        ''' </summary>
        Private versionField As String
        
        Private releaseDateField As String
        
        '''<remarks/>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReleaseDate() As String
            Get
                Return Me.releaseDateField
            End Get
            Set
                Me.releaseDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetLatestVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response parts until Result is read. Index 0 carries the VersionRecord.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As VersionRecord
            Get
                ' Throws instead of returning when the call failed or was cancelled. Reading
                ' Result without first checking Error and Cancelled can therefore raise.
                Me.RaiseExceptionIfNecessary
                ' Yields Nothing if the response had no version element.
                Return CType(Me.results(0),VersionRecord)
            End Get
        End Property
    End Class
End Namespace
