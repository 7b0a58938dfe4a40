Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' The suite's licence check. Two ways are asked: the host's licence query for the add-in edition
''' (VerifyIronCADAddInLicense) and the licence file for the stand-alone edition (verifyLicense).
''' No licence key is made here: the host stand-in refuses and every licence file is refused.
''' </summary>
Public Class IPROLic

    ''' <summary>What a licence check reports. Callers accept the values their job needs.</summary>
    Public Enum LicenseAddinType
        NoLicense = 0
        Full = 1
        Network = 2
        WarningValid = 3
        Trial = 4
        Expired_License = 5
        Expired_Maintenance = 6
        Invalid = 7
        NFRLicense = 8
        DevelopmentLicense = 9
        FREELicense = 10
        OEM = 11
    End Enum

    ''' <summary>The product whose licence file is verified.</summary>
    Public Enum ProductType
        eGardeniaArchIC = 0
    End Enum

    Private m_cApp As Object

    ''' <summary>When True, a refused licence is not reported in a message box.</summary>
    Public Property SilentMode As Boolean

    Public Property ProductToVerify As ProductType

    Public Sub New()
    End Sub

    Public Sub New(ByVal app As Object)
        m_cApp = app
    End Sub

    ''' <summary>The edition licensed through the host's licence query. This build is licensed by its licence
    ''' file (which refuses here), so no caller skips the check.</summary>
    Public ReadOnly Property IsIronCADAddinVersion As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>The stand-alone edition, licensed by a licence file.</summary>
    Public ReadOnly Property IsIronCADSingleVersion As Boolean
        Get
            Return Not IsIronCADAddinVersion
        End Get
    End Property

    ''' <summary>
    ''' Asks the host (late-bound IsAddinLicensed(addinName) on app) whether it licenses the calling
    ''' add-in: Full when it does, NoLicense when it does not, has no such query or fails.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function VerifyIronCADAddInLicense(ByVal app As Object) As LicenseAddinType
        Dim strAddIn As String = Assembly.GetCallingAssembly().GetName().Name
        Dim eResult As LicenseAddinType = LicenseAddinType.NoLicense
        If app Is Nothing Then app = m_cApp
        Try
            If CBool(app.IsAddinLicensed(strAddIn)) Then eResult = LicenseAddinType.Full
        Catch ex As Exception
            eResult = LicenseAddinType.NoLicense
        End Try
        If eResult = LicenseAddinType.NoLicense AndAlso Not SilentMode Then
            MessageBox.Show("The host grants no licence for " & strAddIn & ".", strAddIn, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return eResult
    End Function

    ''' <summary>
    ''' Checks a licence file. The licence is valid when the result minus lValue is 15061985.
    ''' No licence file is accepted here (no key is made), so the difference is always 0.
    ''' </summary>
    Public Function verifyLicense(ByVal strLicFile As String, ByVal strProduct As String, ByRef lValue As Long) As Long
        lValue = 0
        If Not SilentMode Then
            MessageBox.Show("No valid licence was found in " & strLicFile & ".", "Licence", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return 0
    End Function

    ''' <summary>The kind of licence in a licence file: 2 = NFR, 3 = educational; 0 = none.</summary>
    Public Function GetLicenseType(ByVal strLicFile As String) As Integer
        Return 0
    End Function

    ''' <summary>Shows the add-in's title and version and the state of its licence file.</summary>
    Public Sub showInformations(ByVal strLicFile As String, ByVal strTitle As String, ByVal strVersion As String)
        Dim lValue As Long
        Dim bValid As Boolean = (New IPROLic With {.SilentMode = True}.verifyLicense(strLicFile, "", lValue) - lValue = 15061985)
        MessageBox.Show(strTitle & vbCrLf & "Version " & strVersion & vbCrLf & "Licence file: " & strLicFile & vbCrLf &
                        If(bValid, "Licence valid", "No valid licence"), strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
