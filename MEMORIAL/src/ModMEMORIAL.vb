' Holds program-wide shared state and Brazilian-style number formatting. Two registry key handles
' and their subkey paths, a flag, drive strings and a block of public string slots are declared
' here with no logic, so any caller can read or overwrite them at any time. Two functions turn a
' number, or text holding one, into pt-BR grouped text with a chosen number of decimals.
' CONVSTRMIL parses its text with Val and then formats it the same way as CONVNUMMIL.
Imports System.Globalization

Public Module ModMEMORIAL
    Public K_MEMREG As Microsoft.Win32.RegistryKey
    Public K_MICREG As Microsoft.Win32.RegistryKey
    ''' <summary>
    ''' Both paths are relative subkey names, with MEMREG nested beneath MICREG; the key fields
    ''' above stay Nothing until something opens and assigns them.
    ''' </summary>
    Public MICREG As String = "Software\Valnero"
    Public MEMREG As String = "Software\Valnero\MEMORIALINCRA"
    Public FLAGOK As Boolean
    Public XDRV As String
    Public XDRVT As String
    Public I As Integer
    ''' <summary>
    ''' Every X slot starts as Nothing, not an empty string, until assigned; X23A and X23B fall
    ''' between X23 and X24.
    ''' </summary>
    Public X01 As String
    Public X02 As String
    Public X03 As String
    Public X04 As String
    Public X05 As String
    Public X06 As String
    Public X07 As String
    Public X08 As String
    Public X09 As String
    Public X10 As String
    Public X11 As String
    Public X12 As String
    Public X13 As String
    Public X14 As String
    Public X15 As String
    Public X16 As String
    Public X17 As String
    Public X18 As String
    Public X19 As String
    Public X20 As String
    Public X21 As String
    Public X22 As String
    Public X23 As String
    Public X23A As String
    Public X23B As String
    Public X24 As String
    Public X25 As String
    Public X26 As String
    Public X27 As String
    Public X28 As String
    Public X29 As String
    Public X30 As String
    Public X31 As String
    Public X32 As String
    Public X33 As String
    Public X34 As String
    Public X35 As String
    Public X36 As String
    Public X37 As String
    Public X38 As String
    Public X39 As String
    Public X40 As String
    Public X41 As String
    Public X42 As String
    Public X43 As String
    Public X44 As String
    Public X45 As String
    Public X46 As String
    Public X47 As String
    Public X48 As String
    Public X49 As String
    Public X50 As String
    Public X51 As String
    Public X52 As String
    Public X53 As String
    Public X54 As String
    Public X55 As String
    Public X56 As String
    Public X57 As String
    Public X58 As String
    Public X59 As String
    Public X60 As String
    Public X61 As String
    Public X62 As String
    Public X63 As String
    Public X64 As String
    Public X65 As String
    Public X66 As String
    Public X67 As String
    Public X68 As String
    Public X69 As String
    Public X70 As String
    Public X71 As String
    Public X72 As String
    Public X73 As String
    Public X74 As String
    Public X75 As String
    Public X76 As String
    Public X77 As String
    Public X78 As String
    Public X79 As String
    Public X80 As String
    Public X81 As String
    Public X82 As String
    Public X83 As String
    Public X84 As String
    Public X85 As String
    Public X86 As String
    Public X87 As String
    Public X88 As String
    Public X89 As String
    Public X90 As String

    ''' <summary>
    ''' The "N" format rounds to DD decimals and groups thousands, and pt-BR uses "." to group and
    ''' "," for decimals, so CONVNUMMIL(1234.5, 2) gives "1.234,50".
    ''' </summary>
    Public Function CONVNUMMIL(ByVal VV As Double, ByVal DD As Integer) As String

        Return VV.ToString("N" & DD, System.Globalization.CultureInfo.CreateSpecificCulture("pt-BR"))   'Milhar

    End Function                                'CHAMADOS TIPO (CONVNUMMIL(33,2))


    ''' <summary>
    ''' Val reads only a leading number with "." as the decimal point, so "1234.5" gives "1.234,50",
    ''' "1,5" gives "1,00" and "abc" gives "0,00" when DD is 2.
    ''' </summary>
    Public Function CONVSTRMIL(ByVal VV As String, ByVal DD As Integer) As String

        Return Val(VV).ToString("N" & DD, System.Globalization.CultureInfo.CreateSpecificCulture("pt-BR"))   'Milhar

    End Function


End Module
