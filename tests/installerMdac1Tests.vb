Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' One class, so that no two tests run at once against the one registry.
Public Class installerMdac1Tests

    Const sDataAccess As String = "Software\Microsoft\DataAccess"
    Const sAppKey As String = "HKEY_LOCAL_MACHINE\Software\FentaTo\Handy Dandy Planner"

    Public Sub New()
        ' Each test starts with no MDAC recorded
        Registry.LocalMachine.DeleteSubKeyTree(sDataAccess, False)
    End Sub

    Private Shared Function RunInstall(ByVal sSetupDir As String) As Object
        Dim oInstaller As New installerMdac1
        oInstaller.Context = New InstallContext
        oInstaller.Context.Parameters("SetupDir") = sSetupDir
        oInstaller.Install(New Hashtable)
        Return Registry.GetValue("HKEY_LOCAL_MACHINE\" & sDataAccess, "FullInstallVer", Nothing)
    End Function

    ' The test folder, which holds MDAC_Typ.exe (the stand-in); under the test host it has no
    ' trailing separator
    Private Shared Function StandInDir() As String
        Return AppDomain.CurrentDomain.BaseDirectory & Path.DirectorySeparatorChar
    End Function

    <Fact>
    Public Sub UpdateRegistry_SetsNewInstallFlag()
        Call New installerMdac1().UpdateRegistry()
        Assert.Equal("true", Registry.GetValue(sAppKey, "NewInstall", Nothing))
    End Sub

    <Fact>
    Public Sub Install_WithoutMdac_SetsFlagAndWaitsForMdacSetup()
        Registry.LocalMachine.DeleteSubKeyTree("Software\FentaTo", False)
        Assert.Equal("2.8", RunInstall(StandInDir()))
        Assert.Equal("true", Registry.GetValue(sAppKey, "NewInstall", Nothing))
    End Sub

    <Theory>
    <InlineData("2.5", True)>
    <InlineData(Nothing, True)>
    <InlineData("2.6", False)>
    Public Sub Install_RunsMdacSetupOnlyBelowVersion(ByVal sVersion As String, ByVal bRuns As Boolean)
        Dim oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(sDataAccess)
        If sVersion IsNot Nothing Then oKey.SetValue("FullInstallVer", sVersion)
        oKey.Close()

        If bRuns Then
            Assert.Equal("2.8", RunInstall(StandInDir()))
        Else
            ' SetupDir holds no setup here: Install must start nothing
            Dim oEmpty As DirectoryInfo = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
            Assert.Equal(sVersion, RunInstall(oEmpty.FullName & Path.DirectorySeparatorChar))
        End If
    End Sub

End Class
