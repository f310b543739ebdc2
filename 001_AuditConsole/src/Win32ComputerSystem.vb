Imports CommonRoutines.miCp

Public Class Win32ComputerSystem
    ''' <summary>
    ''' Members take the implicit values 0 to 5 in declaration order. Each code is matched by
    ''' position: 0 is Standalone Workstation and 5 is Primary DomainController. Reordering or
    ''' inserting members changes every later mapping.
    ''' </summary>
    Enum Win32ComputerSystemDomainRole
        <ComponentModel.Description("Standalone Workstation")> _
        StandaloneWorkstation
        <ComponentModel.Description("Member Workstation")> _
        MemberWorkstation
        <ComponentModel.Description("Standalone Server")> _
        StandaloneServer
        <ComponentModel.Description("Member Server")> _
        MemberServer
        <ComponentModel.Description("Backup DomainController")> _
        BackupDomainController
        <ComponentModel.Description("Primary DomainController")> _
        PrimaryDomainController
    End Enum
    ''' <summary>
    ''' The string is converted to the enum's underlying integer. The member name is then used to
    ''' fetch its field by reflection and return the DescriptionAttribute text. Example: "3" becomes
    ''' MemberServer, which returns "Member Server".
    ''' </summary>
    Function DomainRoleTypeString(ByVal value As String) As String
        Dim dEnum As Win32ComputerSystemDomainRole = CType(value, Win32ComputerSystemDomainRole)
        Dim dType As Type = dEnum.GetType
        Dim fInfo As Reflection.FieldInfo = dType.GetField(dEnum.ToString)
        Dim dAttributes() As ComponentModel.DescriptionAttribute = _
          fInfo.GetCustomAttributes(GetType( _
          ComponentModel.DescriptionAttribute), False)
        If Not dAttributes Is Nothing AndAlso dAttributes.Length > 0 Then
            Return dAttributes(0).Description
        Else
            Return "Not Recognised"
        End If
    End Function
End Class
