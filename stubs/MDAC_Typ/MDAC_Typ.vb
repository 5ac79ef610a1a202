' Stand-in for MDAC's own setup (MDAC_Typ.exe), which can't be had here and is not rebuilt.
' It only records MDAC as installed, where installerMdac1 reads it, and exits.

Imports System
Imports Microsoft.Win32

Module MDAC_Typ

    ' The MDAC version this stand-in installs
    Const sVersion As String = "2.8"

    Sub Main()

        Dim oKey As RegistryKey

        oKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\DataAccess")
        oKey.SetValue("FullInstallVer", sVersion)
        oKey.Close()

        Console.WriteLine("MDAC " & sVersion & " installed (stand-in)")

    End Sub

End Module
