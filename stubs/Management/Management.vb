' Stand-in for the public surface of the framework's System.Management (WMI client) that the
' Audit Console calls: scopes, paths, connection options, WQL queries, searchers, the object
' collection, management objects and classes, their properties, StdRegProv method calls and the
' exception types. Mono leaves the real assembly unimplemented. Queries are answered for this
' machine by Wmi.vb (classes) and StdRegProv.vb (registry); the host AUDIT_WMI_REMOTE names is a
' remote Windows host that answers as this machine once given its user and password; any other
' host fails at Connect the way an unreachable Windows host does.
Imports System.Runtime.InteropServices

Namespace System.Management

    Public Enum ImpersonationLevel
        [Default] = 0
        Anonymous = 1
        Identify = 2
        Impersonate = 3
        [Delegate] = 4
    End Enum

    Public Enum CimType
        None = 0
        SInt16 = 2
        SInt32 = 3
        Real32 = 4
        Real64 = 5
        [String] = 8
        [Boolean] = 11
        [Object] = 13
        SInt8 = 16
        UInt8 = 17
        UInt16 = 18
        UInt32 = 19
        SInt64 = 20
        UInt64 = 21
        DateTime = 101
        Reference = 102
        Char16 = 103
    End Enum

    ''' <summary>The WMI error codes this stand-in raises (values as WBEM_E_*).</summary>
    Public Enum ManagementStatus
        NoError = 0
        Failed = &H80041001
        NotFound = &H80041002
        InvalidParameter = &H80041008
        InvalidNamespace = &H8004100E
        InvalidClass = &H80041010
        InvalidQuery = &H80041017
        InvalidMethod = &H80041055
        LocalCredentials = &H80041064
    End Enum

    <Serializable>
    Public Class ManagementException
        Inherits SystemException
        Private ReadOnly m_Code As ManagementStatus

        Friend Sub New(code As ManagementStatus, message As String)
            MyBase.New(message)
            m_Code = code
            HResult = CInt(code)
        End Sub

        Public ReadOnly Property ErrorCode As ManagementStatus
            Get
                Return m_Code
            End Get
        End Property
    End Class

    Public Class ConnectionOptions
        Public Property Impersonation As ImpersonationLevel = ImpersonationLevel.Impersonate
        Public Property EnablePrivileges As Boolean
        Public Property Username As String
        Friend m_Password As String
        Public WriteOnly Property Password As String
            Set(value As String)
                m_Password = value
            End Set
        End Property
    End Class

    Public Class ObjectGetOptions
    End Class

    Public Class InvokeMethodOptions
    End Class

    Public Class EnumerationOptions
        Public Property EnumerateDeep As Boolean
        Public Property ReturnImmediately As Boolean = True
    End Class

    Public Class ObjectQuery
        Public Sub New()
        End Sub
        Public Sub New(query As String)
            QueryString = query
        End Sub
        Public Property QueryString As String
        Public Overridable ReadOnly Property QueryLanguage As String
            Get
                Return "WQL"
            End Get
        End Property
    End Class

    Public Class WqlObjectQuery
        Inherits ObjectQuery
        Public Sub New()
        End Sub
        Public Sub New(query As String)
            MyBase.New(query)
        End Sub
    End Class

    ''' <summary>
    ''' A WMI path: "\\server\namespace", "\namespace", "namespace:Class" or a bare class name.
    ''' An empty server, ".", this machine's name, localhost or 127.0.0.1 all mean this machine.
    ''' </summary>
    Public Class ManagementPath
        Public Property Server As String
        Public Property NamespacePath As String = "root\cimv2"
        Public Property ClassName As String = ""

        Public Sub New()
        End Sub

        Public Sub New(path As String)
            Me.Path = path
        End Sub

        Public Property Path As String
            Get
                Dim s As String = "\\" & If(String.IsNullOrEmpty(Server), ".", Server) & "\" & NamespacePath
                Return If(ClassName.Length > 0, s & ":" & ClassName, s)
            End Get
            Set(value As String)
                Dim p As String = If(value, "").Trim().Replace("/", "\")
                Server = Nothing
                If p.StartsWith("\\") Then
                    p = p.Substring(2).TrimStart("\"c)
                    Dim i As Integer = p.IndexOf("\"c)
                    Server = If(i < 0, p, p.Substring(0, i))
                    p = If(i < 0, "", p.Substring(i + 1))
                End If
                p = p.TrimStart("\"c)
                Dim colon As Integer = p.IndexOf(":"c)
                If colon >= 0 Then
                    ' Everything after the colon becomes ClassName, keys included:
                    ' "root\cimv2:Win32_Service.Name='x'" leaves "Win32_Service.Name='x'" as
                    ' ClassName here, whereas System.Management gives "Win32_Service" and keeps
                    ' the key apart.
                    ClassName = p.Substring(colon + 1)
                    p = p.Substring(0, colon)
                ElseIf p.Length > 0 AndAlso p.IndexOf("\"c) < 0 AndAlso Not p.Equals("root", StringComparison.OrdinalIgnoreCase) Then
                    ' A bare name such as "StdRegProv" is a class path relative to the scope.
                    ClassName = p
                    p = ""
                Else
                    ClassName = ""
                End If
                If p.Length > 0 Then NamespacePath = p
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Path
        End Function
    End Class

    Public Class ManagementScope
        Public Property Path As ManagementPath
        Public Property Options As ConnectionOptions
        Private m_Connected As Boolean

        Public Sub New()
            Me.New(New ManagementPath(), New ConnectionOptions())
        End Sub

        Public Sub New(path As String)
            Me.New(New ManagementPath(path), New ConnectionOptions())
        End Sub

        Public Sub New(path As String, options As ConnectionOptions)
            Me.New(New ManagementPath(path), options)
        End Sub

        Public Sub New(path As ManagementPath, options As ConnectionOptions)
            Me.Path = If(path, New ManagementPath())
            Me.Options = If(options, New ConnectionOptions())
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return m_Connected
            End Get
        End Property

        ''' <summary>
        ''' Connects to this machine's namespace. The host AUDIT_WMI_REMOTE names refuses any other
        ''' user and password, or none, as Windows does (access denied). Any other host is unreachable:
        ''' the same COM error as a Windows host whose RPC server does not answer, raised at once and
        ''' with no traffic.
        ''' </summary>
        Public Sub Connect()
            Dim remote As String() = Wmi.RemoteLogon(Path.Server)
            If remote IsNot Nothing Then
                If Not (String.Equals(Options.Username, remote(1), StringComparison.OrdinalIgnoreCase) AndAlso Options.m_Password = remote(2)) Then
                    m_Connected = False
                    Throw New UnauthorizedAccessException("Access is denied. (Exception from HRESULT: 0x80070005 (E_ACCESSDENIED))")
                End If
            ElseIf Not Wmi.IsThisMachine(Path.Server) Then
                m_Connected = False
                Throw New COMException("The RPC server is unavailable. (Exception from HRESULT: 0x800706BA)", &H800706BA)
            ElseIf Not String.IsNullOrEmpty(Options.Username) Then
                Throw New ManagementException(ManagementStatus.LocalCredentials, "User credentials cannot be used for local connections ")
            End If
            If Not Wmi.NamespaceExists(Path.NamespacePath) Then
                Throw New ManagementException(ManagementStatus.InvalidNamespace, "Invalid namespace ")
            End If
            m_Connected = True
        End Sub

        Friend Sub EnsureConnected()
            If Not m_Connected Then Connect()
        End Sub
    End Class

    Public Class PropertyData
        Friend Sub New(name As String, type As CimType, isArray As Boolean, value As Object)
            Me.Name = name
            Me.Type = type
            Me.IsArray = isArray
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As CimType
        Public ReadOnly Property IsArray As Boolean
        Public Property Value As Object
    End Class

    Public Class PropertyDataCollection
        Implements IEnumerable
        Private ReadOnly m_List As New List(Of PropertyData)

        Friend Sub Add(p As PropertyData)
            m_List.Add(p)
        End Sub

        Friend Function Find(name As String) As PropertyData
            Return m_List.Find(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Looks a property up by name, ignoring case as WMI does.</summary>
        Default Public ReadOnly Property Item(propertyName As String) As PropertyData
            Get
                Dim p As PropertyData = Find(propertyName)
                If p Is Nothing Then Throw New ManagementException(ManagementStatus.NotFound, "Not found ")
                Return p
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    ''' <summary>One WMI object (instance, class or method parameters) with its class name.</summary>
    Public Class ManagementBaseObject
        Implements IDisposable
        Private ReadOnly m_Properties As New PropertyDataCollection()
        Friend ClassName As String = ""
        Friend NamespaceName As String = ""

        Friend Sub New()
        End Sub

        Friend Sub New(className As String, namespaceName As String)
            Me.ClassName = className
            Me.NamespaceName = namespaceName
        End Sub

        Public ReadOnly Property Properties As PropertyDataCollection
            Get
                Return m_Properties
            End Get
        End Property

        Default Public Property Item(propertyName As String) As Object
            Get
                Return GetPropertyValue(propertyName)
            End Get
            Set(value As Object)
                SetPropertyValue(propertyName, value)
            End Set
        End Property

        ''' <summary>Reads a property, or one of the system properties __CLASS, __NAMESPACE and __SERVER.</summary>
        Public Function GetPropertyValue(propertyName As String) As Object
            ' Only three system properties are answered here. Others such as __PATH, __RELPATH or
            ' __GENUS fall through to the property list and throw NotFound, although
            ' System.Management gives every object these. __SERVER is always this machine's name,
            ' even when the scope named the remote host.
            Select Case If(propertyName, "").ToUpperInvariant()
                Case "__CLASS" : Return ClassName
                Case "__NAMESPACE" : Return NamespaceName
                Case "__SERVER" : Return Environment.MachineName
            End Select
            Return m_Properties(propertyName).Value
        End Function

        Public Sub SetPropertyValue(propertyName As String, value As Object)
            Dim p As PropertyData = m_Properties(propertyName)
            p.Value = Wmi.ToCim(value, p.Type, p.IsArray)
        End Sub

        ''' <summary>
        ''' This does nothing here, whereas in System.Management Dispose releases the underlying WMI
        ''' object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject

        Public Sub New()
        End Sub

        Friend Sub New(className As String, namespaceName As String)
            MyBase.New(className, namespaceName)
        End Sub
    End Class

    ''' <summary>A WMI class: used for StdRegProv's methods and to list a namespace's classes.</summary>
    Public Class ManagementClass
        Inherits ManagementObject
        Private m_Scope As ManagementScope
        Private m_Path As ManagementPath

        Public Sub New(path As String)
            Me.New(Nothing, New ManagementPath(path), Nothing)
        End Sub

        Public Sub New(scope As ManagementScope, path As ManagementPath, options As ObjectGetOptions)
            MyBase.New(If(path Is Nothing, "", path.ClassName), "")
            m_Path = If(path, New ManagementPath())
            m_Scope = If(scope, New ManagementScope(New ManagementPath("\\" & If(m_Path.Server, ".") & "\" & m_Path.NamespacePath), Nothing))
        End Sub

        Public Property Scope As ManagementScope
            Get
                Return m_Scope
            End Get
            Set(value As ManagementScope)
                m_Scope = value
            End Set
        End Property

        Public Property Path As ManagementPath
            Get
                Return m_Path
            End Get
            Set(value As ManagementPath)
                m_Path = value
                ClassName = value.ClassName
            End Set
        End Property

        ''' <summary>The class's subclasses; for a namespace path (no class), every class in it.</summary>
        Public Function GetSubclasses() As ManagementObjectCollection
            Return GetSubclasses(New EnumerationOptions())
        End Function

        Public Function GetSubclasses(options As EnumerationOptions) As ManagementObjectCollection
            Dim scope As ManagementScope = m_Scope
            Return New ManagementObjectCollection(Function()
                                                       scope.EnsureConnected()
                                                       Return Wmi.Subclasses(scope.Path.NamespacePath, ClassName, options IsNot Nothing AndAlso options.EnumerateDeep)
                                                   End Function)
        End Function

        ''' <summary>An empty in-parameters object for the method, to fill with SetPropertyValue.</summary>
        Public Function GetMethodParameters(methodName As String) As ManagementBaseObject
            ' Only StdRegProv has methods here. Any other class throws NotFound, and a StdRegProv
            ' method outside the few read methods throws InvalidMethod, unlike System.Management,
            ' which serves any class's methods.
            Return StdRegProv.InParameters(ClassName, methodName)
        End Function

        Public Function InvokeMethod(methodName As String, inParameters As ManagementBaseObject, options As InvokeMethodOptions) As ManagementBaseObject
            ' The options argument is ignored here; System.Management applies its timeout and
            ' context.
            m_Scope.EnsureConnected()
            Return StdRegProv.Invoke(ClassName, methodName, inParameters)
        End Function
    End Class

    ''' <summary>The result of a query: the query runs when the collection is first enumerated.</summary>
    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable
        Private ReadOnly m_Run As Func(Of List(Of ManagementBaseObject))
        Private m_Items As List(Of ManagementBaseObject)

        Friend Sub New(run As Func(Of List(Of ManagementBaseObject)))
            m_Run = run
        End Sub

        Private Function Items() As List(Of ManagementBaseObject)
            If m_Items Is Nothing Then m_Items = m_Run()
            Return m_Items
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property

        Public Function GetEnumerator() As ManagementObjectEnumerator
            Return New ManagementObjectEnumerator(Items())
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>
        ''' This is also empty here, whereas System.Management's collection releases its WMI
        ''' enumerator on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Class ManagementObjectEnumerator
            Implements IEnumerator, IDisposable
            Private ReadOnly m_List As List(Of ManagementBaseObject)
            Private m_Index As Integer = -1

            Friend Sub New(list As List(Of ManagementBaseObject))
                m_List = list
            End Sub

            Public ReadOnly Property Current As ManagementBaseObject
                Get
                    Return m_List(m_Index)
                End Get
            End Property

            Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                m_Index += 1
                Return m_Index < m_List.Count
            End Function

            Public Sub Reset() Implements IEnumerator.Reset
                m_Index = -1
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Public Property Scope As ManagementScope
        Public Property Query As ObjectQuery
        Public Property Options As EnumerationOptions

        Public Sub New()
            Me.New(CType(Nothing, ManagementScope), New ObjectQuery(), Nothing)
        End Sub

        Public Sub New(queryString As String)
            Me.New(CType(Nothing, ManagementScope), New ObjectQuery(queryString), Nothing)
        End Sub

        Public Sub New(scope As ManagementScope, query As ObjectQuery)
            Me.New(scope, query, Nothing)
        End Sub

        Public Sub New(scope As ManagementScope, query As ObjectQuery, options As EnumerationOptions)
            Me.Scope = If(scope, New ManagementScope())
            Me.Query = query
            Me.Options = If(options, New EnumerationOptions())
        End Sub

        ''' <summary>Connects the scope if needed and returns the query's objects.</summary>
        Public Function [Get]() As ManagementObjectCollection
            Dim sc As ManagementScope = Scope
            Dim wql As String = If(Query Is Nothing, "", Query.QueryString)
            sc.EnsureConnected()
            Return New ManagementObjectCollection(Function() Wmi.Run(sc.Path.NamespacePath, wql))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
