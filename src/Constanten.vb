''' <summary>
''' Shared string constants: the address of a remote query script with its host name, and a readable
''' list of storage controller drivers with one entry per line.
''' </summary>
Public Class Constanten

    Public Const DB_DP As String = "http://www.vendor.example/php/DPCOPY/EASYMIGRATION/ScriptFiles/query.php"
    Public Const DB_DP_PLACE As String = "www.vendor.example"

    ''' <summary>
    ''' vbNewLine goes only between entries, so the text has no leading or trailing line break and
    ''' shows seven driver lines.
    ''' </summary>
    Public Const DP_Driver_List As String = "iastor (Intel AHCI driver)" & vbNewLine _
                                                & "pciide (Standard Microsoft PCI UDMA driver)" _
                                                & vbNewLine & "intelide (Standard Intel UDMA driver)" & vbNewLine _
                                                & "viamraid (VIA UDMA driver)" _
                                                & vbNewLine & "mvs91xx (Marvell RAID\IDE\AHCI driver)" _
                                                & vbNewLine & "ahcix64/86 (AMD RAID driver)" _
                                                & vbNewLine & "amd_sata (AMD Sata\AHCI driver)"

End Class
