' Does the setup host's part: runs the install custom action with /SetupDir=<first argument>.

Imports System.Configuration.Install
Imports clslibMdacInstall

Module Program

    Sub Main(ByVal args() As String)

        Dim oInstaller As New installerMdac1

        ' The setup folder must end with a path separator
        oInstaller.Context = New InstallContext
        oInstaller.Context.Parameters("SetupDir") = args(0)
        oInstaller.Install(New Hashtable)
        oInstaller.Dispose()

    End Sub

End Module
