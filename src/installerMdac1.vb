Option Strict On
Option Explicit On 

Imports System
Imports System.Configuration.Install
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms

<RunInstaller(True)> Public Class installerMdac1
    Inherits System.Configuration.Install.Installer

    Dim SetupDir As String

#Region " Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Public Overrides Sub Install(ByVal stateSaver As IDictionary)

        ' SetupDir is joined straight onto "MDAC_Typ.exe", so it must end with a path separator.
        SetupDir = Context.Parameters("SetupDir")
        MyBase.Install(stateSaver)
        ' The flag is written before the MDAC check, so it is set even when MDAC is already
        ' current.
        UpdateRegistry()

        ' Check to see if we should install MDAC
        If CheckRegForMDAC("2.6") Then
            InstallMdac()
        End If

    End Sub


    Public Sub UpdateRegistry()

        Dim oKey As RegistryKey

        ' Make sure the software key is present
        oKey = Registry.LocalMachine    'LocalMachine
        oKey.CreateSubKey("Software\FentaTo\Handy Dandy Planner").Close()
        oKey.Close()

        ' Write the key that tells HDS to launch the
        ' installer the next time it starts
        oKey = Registry.LocalMachine.OpenSubKey("Software\FentaTo\Handy Dandy Planner", True)
        ' On its next start the application reads this "true" and runs its first-run setup.
        oKey.SetValue("NewInstall", "true")
        oKey.Close()

    End Sub

    Public Sub InstallMdac()

        Dim oProcess As System.Diagnostics.Process

        oProcess = System.Diagnostics.Process.Start(SetupDir & "MDAC_Typ.exe", "")

        ' Install does not return until MDAC_Typ.exe exits, so MDAC is in place before the install
        ' carries on.
        Do Until oProcess.HasExited
            ' Do nothing, but wait for MDAC to finish it's install
        Loop
        oProcess.Dispose()

    End Sub

    Private Function CheckRegForMDAC(ByVal sVersion As String) As Boolean
        ' Returns whether MDAC is missing or older than the given version

        Dim oKey As RegistryKey
        Dim oSubKey As RegistryKey
        Dim oDataKey As RegistryKey
        Dim sTemp As String
        Dim bResponse As Boolean

        oKey = Registry.LocalMachine.OpenSubKey("Software")
        sTemp = ""
        ' Starting at True means any missing key along Software\Microsoft\DataAccess marks MDAC as
        ' needing install.
        bResponse = True

        If oKey Is Nothing = False Then

            oSubKey = oKey.OpenSubKey("Microsoft")
            If oSubKey Is Nothing = False Then

                ' Read MDAC version info
                oDataKey = oSubKey.OpenSubKey("DataAccess")

                If oDataKey Is Nothing = False Then
                    sTemp = CType(oDataKey.GetValue("FullInstallVer", "0.00"), String)
                    ' With no FullInstallVer value the default "0.00" is read, which is below
                    ' "2.6", so the MDAC installer runs.
                    If Val(sTemp) >= Val(sVersion) Then bResponse = False
                    oDataKey.Close()

                End If
                oSubKey.Close()

            End If
            oKey.Close()
        End If

        Return bResponse

    End Function


End Class
