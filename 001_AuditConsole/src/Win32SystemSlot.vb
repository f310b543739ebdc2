Imports CommonRoutines.miCp

Public Class Win32SystemSlot

#Region " Enumerations "

    ''' <summary>
    ''' Codes map by position from 0. Unknown is 0, Male is 2, PCI is 43, USB is 53 and PCI_E is
    ''' 124, the highest code. Every member needs a distinct name and a DescriptionAttribute.
    ''' Inserting, removing or reordering a member shifts every code after it.
    ''' </summary>
    Private Enum Win32SystemSlotConnectorType
        ''' <summary>
        ''' Code 0. In Win32SystemSlotCurrentUsage, 0 means Reserved and Unknown is 2, so the two
        ''' enums must not be interchanged.
        ''' </summary>
        <ComponentModel.Description("Unknown")> _
            Unknown
        <ComponentModel.Description("Other")> _
            Other
        <ComponentModel.Description("Male")> _
            Male
        <ComponentModel.Description("Female")> _
            Female
        <ComponentModel.Description("Shielded")> _
            Shielded
        <ComponentModel.Description("Unshielded")> _
            Unshielded
        <ComponentModel.Description("SCSI (A)> High-Density (50 pins)>")> _
            SCSI_A_HD50
        <ComponentModel.Description("SCSI (A)> Low-Density (50 pins)>")> _
            SCSI_A_LD50
        <ComponentModel.Description("SCSI (P)> High-Density (68 pins)>")> _
            SCSI_P_HD68
        <ComponentModel.Description("SCSI SCA-I (80 pins)>")> _
            SCSI_I_80
        <ComponentModel.Description("SCSI SCA-II (80 pins)>")> _
            SCSI_II_80
        <ComponentModel.Description("SCSI Fibre Channel (DB-9, Copper)>")> _
            SCSI_FC_DB9
        <ComponentModel.Description("SCSI Fibre Channel (Fibre)>")> _
            SCSI_FC_Fibre
        <ComponentModel.Description("SCSI Fibre Channel SCA-II (40 pins)>")> _
            SCSI_SCAII_40
        <ComponentModel.Description("SCSI Fibre Channel SCA-II (20 pins)>")> _
            SCSI_SCAII_20
        ''' <summary>
        ''' Code 15, the last of the SCSI group that starts at 6.
        ''' </summary>
        <ComponentModel.Description("SCSI Fibre Channel BNC")> _
            SCSI_FC_BNC
        <ComponentModel.Description("ATA 3-1/2 Inch (40 pins)>")> _
            ATA_3P5_40
        <ComponentModel.Description("ATA 2-1/2 Inch (44 pins)>")> _
            ATA_2P5_44
        <ComponentModel.Description("ATA-2")> _
            ATA_2
        <ComponentModel.Description("ATA-3")> _
            ATA_3
        <ComponentModel.Description("ATA/66")> _
            ATA_66
        <ComponentModel.Description("DB-9")> _
            DB_9
        <ComponentModel.Description("DB-15")> _
            DB_15
        <ComponentModel.Description("DB-25")> _
            DB_25
        <ComponentModel.Description("DB-36")> _
            DB_36
        <ComponentModel.Description("RS-232C")> _
            RS232C
        <ComponentModel.Description("RS-422")> _
            RS422
        <ComponentModel.Description("RS-423")> _
            RS423
        <ComponentModel.Description("RS-485")> _
            RS485
        <ComponentModel.Description("RS-449")> _
            RS449
        <ComponentModel.Description("V.35")> _
            V35
        <ComponentModel.Description("X.21")> _
            X21
        <ComponentModel.Description("IEEE-488")> _
            IEEE_488
        <ComponentModel.Description("AUI")> _
            AUI
        <ComponentModel.Description("UTP Category 3")> _
            UTP_CAT3
        <ComponentModel.Description("UTP Category 4")> _
            UTP_CAT4
        <ComponentModel.Description("UTP Category 5")> _
            UTP_CAT5
        <ComponentModel.Description("BNC")> _
            BNC
        <ComponentModel.Description("RJ11")> _
            RJ11
        <ComponentModel.Description("RJ45")> _
            RJ45
        <ComponentModel.Description("Fiber MIC")> _
            Fiber_MIC
        <ComponentModel.Description("Apple AUI")> _
            Apple_AUI
        <ComponentModel.Description("Apple GeoPort")> _
            Apple_GeoPort
        ''' <summary>
        ''' Code 43. The bus types ISA, EISA, VESA and the PCMCIA family follow at 44 through 50.
        ''' </summary>
        <ComponentModel.Description("PCI")> _
            PCI
        <ComponentModel.Description("ISA")> _
            ISA
        <ComponentModel.Description("EISA")> _
            EISA
        <ComponentModel.Description("VESA")> _
            VESA
        <ComponentModel.Description("PCMCIA")> _
            PCMCIA
        <ComponentModel.Description("PCMCIA Type I")> _
            PCMCIA_Type_I
        <ComponentModel.Description("PCMCIA Type II")> _
            PCMCIA_Type_II
        <ComponentModel.Description("PCMCIA Type III")> _
            PCMCIA_Type_III
        <ComponentModel.Description("ZV Port")> _
            ZV_Port
        <ComponentModel.Description("CardBus")> _
            CardBus
        ''' <summary>
        ''' Code 53. IEEE 1394 follows at 54.
        ''' </summary>
        <ComponentModel.Description("USB")> _
            USB
        <ComponentModel.Description("IEEE 1394")> _
            IEEE_1394
        <ComponentModel.Description("HIPPI")> _
            HIPPI
        <ComponentModel.Description("HSSDC (6 pins)>")> _
            HSSDC_6
        <ComponentModel.Description("GBIC")> _
            GBIC
        <ComponentModel.Description("DIN")> _
            DIN
        <ComponentModel.Description("Mini-DIN")> _
            Mini_DIN
        <ComponentModel.Description("Micro-DIN")> _
            Micro_DIN
        <ComponentModel.Description("PS/2")> _
            PS2
        <ComponentModel.Description("Infrared")> _
            Infrared
        <ComponentModel.Description("HP-HIL")> _
            HP_HIL
        <ComponentModel.Description("Access.bus")> _
            Access_Bus
        <ComponentModel.Description("NuBus")> _
            NuBus
        <ComponentModel.Description("Centronics")> _
            Centronics
        <ComponentModel.Description("Mini-Centronics")> _
            Mini_Centronics
        <ComponentModel.Description("Mini-Centronics Type-14")> _
            Mini_Centronics_T14
        <ComponentModel.Description("Mini-Centronics Type-20")> _
            Mini_Centronics_T20
        <ComponentModel.Description("Mini-Centronics Type-26")> _
            Mini_Centronics_T26
        <ComponentModel.Description("Bus Mouse")> _
            Bus_Mouse
        <ComponentModel.Description("ADB")> _
            ADB
        <ComponentModel.Description("AGP")> _
            AGP
        <ComponentModel.Description("VME Bus")> _
            VME_Bus
        <ComponentModel.Description("VME64")> _
            VME64
        <ComponentModel.Description("Proprietary")> _
            Proprietary
        <ComponentModel.Description("Proprietary Processor Card Slot")> _
            Proprietary_PCS
        <ComponentModel.Description("Proprietary Memory Card Slot")> _
            Proprietary_MCS
        <ComponentModel.Description("Proprietary I/O Riser Slot")> _
            Proprietary_IO_RS
        ''' <summary>
        ''' Code 80. AGP2X and AGP4X take 81 and 82, while AGP8X sits much later at 123.
        ''' </summary>
        <ComponentModel.Description("PCI-66MHZ")> _
            PCI_66MHZ
        <ComponentModel.Description("AGP2X")> _
            AGP2X
        <ComponentModel.Description("AGP4X")> _
            AGP4X
        <ComponentModel.Description("PC-98")> _
            PC_98
        <ComponentModel.Description("PC-98-Hireso")> _
            PC_98_Hireso
        <ComponentModel.Description("PC-H98")> _
            PC_H98
        <ComponentModel.Description("PC-98Note")> _
            PC_98Note
        <ComponentModel.Description("PC-98Full")> _
            PC_98Full
        ''' <summary>
        ''' Code 88. Its description text is shared with PCI_X2.
        ''' </summary>
        <ComponentModel.Description("PCI-X")> _
            PCI_X
        <ComponentModel.Description("SSA SCSI")> _
            SSA_SCSI
        <ComponentModel.Description("Circular")> _
            Circular
        <ComponentModel.Description("On-Board IDE Connector")> _
            OnBoard_IDE_Connector
        <ComponentModel.Description("On-Board Floppy Connector")> _
            OnBoard_Floppy_Connector
        <ComponentModel.Description("9 Pin Dual Inline")> _
            Dual_Inline_9Pin
        <ComponentModel.Description("25 Pin Dual Inline")> _
            Dual_Inline_25Pin
        <ComponentModel.Description("50 Pin Dual Inline")> _
            Dual_Inline_50Pin
        <ComponentModel.Description("68 Pin Dual Inline")> _
            Dual_Inline_68Pin
        <ComponentModel.Description("On-Board Sound Connector")> _
            OnBoard_Sound_Connector
        <ComponentModel.Description("Mini-Jack")> _
            Mini_Jack
        ''' <summary>
        ''' Code 99. It gets its own member name so reflection can find a separate field, yet it
        ''' returns the same "PCI-X" text as code 88. Both codes therefore display identically.
        ''' </summary>
        <ComponentModel.Description("PCI-X")> _
            PCI_X2
        <ComponentModel.Description("Sbus IEEE 1396-1993 32 Bit")> _
            Sbus_IEEE_1396_1993_32Bit
        <ComponentModel.Description("Sbus IEEE 1396-1993 64 Bit")> _
            Sbus_IEEE_1396_1993_64Bit
        <ComponentModel.Description("MCA")> _
            MCA
        <ComponentModel.Description("GIO")> _
            GIO
        <ComponentModel.Description("XIO")> _
            XIO
        <ComponentModel.Description("HIO")> _
            HIO
        <ComponentModel.Description("NGIO")> _
            NGIO
        <ComponentModel.Description("PMC")> _
            PMC
        <ComponentModel.Description("MTRJ")> _
            MTRJ
        <ComponentModel.Description("VF-45")> _
            VF_45
        <ComponentModel.Description("Future I/O")> _
            Future_IO
        <ComponentModel.Description("SC")> _
            SC
        <ComponentModel.Description("SG")> _
            SG
        <ComponentModel.Description("Electrical")> _
            Electrical
        <ComponentModel.Description("Optical")> _
            Optical
        <ComponentModel.Description("Ribbon")> _
            Ribbon
        <ComponentModel.Description("GLM")> _
            GLM
        <ComponentModel.Description("1x9")> _
            Onex9
        <ComponentModel.Description("Mini SG")> _
            Mini_SG
        <ComponentModel.Description("LC")> _
            LC
        <ComponentModel.Description("HSSC")> _
            HSSC
        <ComponentModel.Description("VHDCI Shielded (68 pins)>")> _
            VHDCI_Shielded
        <ComponentModel.Description("InfiniBand")> _
            InfiniBand
        <ComponentModel.Description("AGP8X")> _
            AGP8X
        ''' <summary>
        ''' Code 124, the last member. New codes must be appended after it so the existing numbers
        ''' keep their meaning.
        ''' </summary>
        <ComponentModel.Description("PCI-E")> _
            PCI_E
    End Enum

    ''' <summary>
    ''' Codes map by position: 0 Reserved, 1 Other, 2 Unknown, 3 Available, 4 In Use.
    ''' </summary>
    Private Enum Win32SystemSlotCurrentUsage
        <ComponentModel.Description("Reserved")> _
          Reserved
        <ComponentModel.Description("Other")> _
          Other
        <ComponentModel.Description("Unknown")> _
          Unknown
        <ComponentModel.Description("Available")> _
          Available
        <ComponentModel.Description("In Use")> _
          InUse
    End Enum

#End Region

#Region " Methods "

    ''' <summary>
    ''' Instance method, so callers need a Win32SystemSlot object. The enum is Private, so callers
    ''' pass the raw code as a string and get back display text.
    ''' </summary>
    Function ConnectorTypeString(ByVal value As String) As String
        ' The string is converted through the enum's underlying integer type. Example: "43"
        ' becomes PCI and "2" becomes Male.
        Dim cEnum As Win32SystemSlotConnectorType = _
            CType(value, Win32SystemSlotConnectorType)
        ' The name is bracketed because cType, ignoring case, is the CType keyword in Visual
        ' Basic.
        Dim [cType] As Type = cEnum.GetType
        ' ToString gives the member name, such as "PCI". GetField finds the public static field of
        ' that name, which carries the attributes.
        Dim fInfo As Reflection.FieldInfo = [cType].GetField(cEnum.ToString)
        If fInfo Is Nothing Then Return "Not Recognised"
        ' Passing False does not search inherited attributes. Each member's own single
        ' DescriptionAttribute is the one returned.
        Dim cAttributes() As ComponentModel.DescriptionAttribute = _
            fInfo.GetCustomAttributes(GetType( _
            ComponentModel.DescriptionAttribute), False)
        ' The first attribute's text is returned, such as "PCI" for code 43. "Not Recognised"
        ' comes back when no member has the code or the member found has no DescriptionAttribute.
        If Not cAttributes Is Nothing AndAlso cAttributes.Length > 0 Then
            Return cAttributes(0).Description
        Else
            Return "Not Recognised"
        End If
    End Function

    ''' <summary>
    ''' Same lookup as ConnectorTypeString, but against the usage enum. Example: "4" becomes InUse,
    ''' which returns "In Use"; "3" returns "Available".
    ''' </summary>
    Function CurrentUsageString(ByVal value As String) As String
        ' A string that is not a number cannot be converted to the enum, and the conversion throws
        ' before any lookup.
        Dim cEnum As Win32SystemSlotCurrentUsage = _
            CType(value, Win32SystemSlotCurrentUsage)
        Dim [cType] As Type = cEnum.GetType
        Dim fInfo As Reflection.FieldInfo = [cType].GetField(cEnum.ToString)
        If fInfo Is Nothing Then Return "Not Recognised"
        Dim cAttributes() As ComponentModel.DescriptionAttribute = _
            fInfo.GetCustomAttributes(GetType( _
            ComponentModel.DescriptionAttribute), False)
        ' Every usage member declares a description, so any code that names a member returns its
        ' text rather than "Not Recognised".
        If Not cAttributes Is Nothing AndAlso cAttributes.Length > 0 Then
            Return cAttributes(0).Description
        Else
            Return "Not Recognised"
        End If
    End Function

#End Region

End Class
