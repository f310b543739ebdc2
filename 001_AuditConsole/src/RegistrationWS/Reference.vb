Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RegistrationWS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="RegistrationSoap", [Namespace]:="http://galnofen.com/")>  _
    Partial Public Class Registration
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the SOAP header. The SoapHeaderAttribute on CreateRegistrationRecord
        ''' names RegistrationRecordValue, so the record held here is serialized into the header of
        ''' every CreateRegistrationRecord call. Set it before calling, because the call sends no
        ''' body arguments of its own.
        ''' </summary>
        Private registrationRecordValueField As RegistrationRecord
        
        ''' <summary>
        ''' Completion callback for the event-based async call, created on first use by
        ''' CreateRegistrationRecordAsync and reused for every later call.
        ''' </summary>
        Private CreateRegistrationRecordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when the caller chose the credential setting. False when the constructor turned on
        ''' default credentials only because the endpoint is a localhost URL. The Url setter reads
        ''' this flag to decide whether it may undo that automatic choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter below. At this point MyBase.Url
            ' has no local endpoint yet, so the setter never clears credentials here.
            Me.Url = Global.AuditConsole.MySettings.Default.AuditConsole_RegistrationWS_Registration
            ' A localhost endpoint on port 1024 or above gets default credentials. Setting
            ' UseDefaultCredentials through the shadowed property flips the explicit flag to True,
            ' so the next line must follow it to mark the choice as automatic again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Keeps the automatic choice undoable. If this line ran before the previous one,
                ' the flag would end up True and a later move to a remote Url would keep sending
                ' default credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is True, so the Url setter's clearing branch
                ' can never fire for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Header value read by the SOAP serializer through the name given in SoapHeaderAttribute.
        ''' Renaming the property requires changing that attribute argument too.
        ''' </summary>
        Public Property RegistrationRecordValue() As RegistrationRecord
            Get
                Return Me.registrationRecordValueField
            End Get
            Set
                Me.registrationRecordValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows, not Overrides: only code holding a Registration-typed reference reaches this
        ''' setter. Assigning Url through a SoapHttpClientProtocol reference skips the credential
        ''' handling.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when all three hold: the old Url is local,
                ' the credential choice was automatic, and the new Url is not local. Example:
                ' moving from localhost:8080 to a remote host on port 80 clears them. Moving from
                ' localhost:8080 to localhost:9090 keeps them.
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
                ' Any assignment by a caller counts as explicit, even assigning the current value.
                ' After that, Url changes leave credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event CreateRegistrationRecordCompleted As CreateRegistrationRecordCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("RegistrationRecordValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://galnofen.com/CreateRegistrationRecord", RequestNamespace:="http://galnofen.com/", ResponseNamespace:="http://galnofen.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreateRegistrationRecord()
            ' The empty argument array matches the parameterless wrapped request. All registration
            ' data travels in the header from RegistrationRecordValue. A fault from the service
            ' surfaces as an exception from Invoke.
            Me.Invoke("CreateRegistrationRecord", New Object(-1) {})
        End Sub
        
        '''<remarks/>
        Public Function BeginCreateRegistrationRecord(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same call under the IAsyncResult pattern. EndCreateRegistrationRecord
            ' must be called with the returned result to finish it and observe any error.
            Return Me.BeginInvoke("CreateRegistrationRecord", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndCreateRegistrationRecord(ByVal asyncResult As System.IAsyncResult)
            ' Completes a call begun with BeginCreateRegistrationRecord. An exception from the
            ' call is raised here rather than in the callback.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateRegistrationRecordAsync()
            ' Event-based overload with no user state. Completion is reported only through
            ' CreateRegistrationRecordCompleted.
            Me.CreateRegistrationRecordAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateRegistrationRecordAsync(ByVal userState As Object)
            If (Me.CreateRegistrationRecordOperationCompleted Is Nothing) Then
                Me.CreateRegistrationRecordOperationCompleted = AddressOf Me.OnCreateRegistrationRecordOperationCompleted
            End If
            ' InvokeAsync reports completion through the SendOrPostCallback on the synchronization
            ' context current when the call started. Started from a Windows Forms thread, the
            ' Completed handler therefore runs on that thread.
            Me.InvokeAsync("CreateRegistrationRecord", New Object(-1) {}, Me.CreateRegistrationRecordOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateRegistrationRecordOperationCompleted(ByVal arg As Object)
            ' CreateRegistrationRecordCompletedEvent is the delegate field that Visual Basic
            ' creates for the event. When it is Nothing, no handler is subscribed and the result
            ' is dropped.
            If (Not (Me.CreateRegistrationRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs
                invokeArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation returns nothing, so the plain AsyncCompletedEventArgs is enough. A
                ' failure arrives only in Error, so handlers must check Error and Cancelled before
                ' treating the registration as done.
                RaiseEvent CreateRegistrationRecordCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URI whose host name equals localhost, ignoring case,
        ''' on port 1024 or higher. Nothing and String.Empty return False before parsing. A string
        ''' that is not an absolute URI makes the Uri constructor throw UriFormatException.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://galnofen.com/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://galnofen.com/", IsNullable:=false)>  _
    Partial Public Class RegistrationRecord
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Each field below backs a public property that the XML serializer writes as a child
        ''' element of the header, in the RegistrationRecord namespace.
        ''' </summary>
        Private registrantField As String
        
        Private emailAddressField As String
        
        Private telephoneField As String
        
        Private countryField As String
        
        ''' <summary>
        ''' Value type: a record sent without setting it carries 0.
        ''' </summary>
        Private noOfComputersField As Integer
        
        Private commentField As String
        
        Private organizationField As String
        
        Private addressField As String
        
        Private cityField As String
        
        Private postcodeField As String
        
        ''' <summary>
        ''' Value type: an unset record sends False.
        ''' </summary>
        Private newsletterField As Boolean
        
        ''' <summary>
        ''' Filled by XmlAnyAttribute with any attributes on the header element that match no
        ''' property. This lets them survive a read and be written back out.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property Registrant() As String
            Get
                Return Me.registrantField
            End Get
            Set
                Me.registrantField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Telephone() As String
            Get
                Return Me.telephoneField
            End Get
            Set
                Me.telephoneField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NoOfComputers() As Integer
            Get
                Return Me.noOfComputersField
            End Get
            Set
                Me.noOfComputersField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Organization() As String
            Get
                Return Me.organizationField
            End Get
            Set
                Me.organizationField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property City() As String
            Get
                Return Me.cityField
            End Get
            Set
                Me.cityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Postcode() As String
            Get
                Return Me.postcodeField
            End Get
            Set
                Me.postcodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Newsletter() As Boolean
            Get
                Return Me.newsletterField
            End Get
            Set
                Me.newsletterField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
End Namespace
