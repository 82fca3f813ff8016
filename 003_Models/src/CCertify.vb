' Checks the licence at startup. It reads a licence file from the application folder and a stored
' certification key from the registry under LocalMachine SOFTWARE, or under Wow6432Node below it.
' It then validates the pair through the native pChk routine. If the stored key is missing or
' rejected, the user enters a key in FCertify; the key is validated the same way and saved to the
' registry if accepted. A missing file, a cancelled prompt, a rejected key or any exception makes
' it show an error and return False.
Imports Util

Public Class CCertify
    Private Const SOFT_KEY_NM As String = "SOFTWARE"
    Private Const SOFT_KEY_NM_SUB As String = "Wow6432Node"
    Private Const COMP_KEY_NM As String = "COMP_KEY_NM"
    Private Const PRODUCT_KEY_NM_SE As String = "PRODUCT_KEY_NM_SE"
    Private Const CERTIFY_KEY_NM As String = "CertificationKey"

    ''' <summary>
    ''' Native routine that takes the licence text and a key. pChkLicense treats a return of 1 as
    ''' valid.
    ''' </summary>
    Private Declare Function pChk Lib "certify.dll" Alias "_Chk@8" _
        (ByVal cpLicense As String, ByVal cpKey As String) As Integer

    Public Shared Function ChkCertification() As Boolean
        Dim fio As New CFileIo
        Dim sFilePath As String = CMainCtrl.GetWithAppPath(CMainFileRes.Inst.LICENSE_FILE)
        If Not fio.FileExists(sFilePath) Then
            CMsgMgr.ViewErr(CMainMsgRes.NO_LICENSE_FILE)
            Return False
        End If

        Dim sCrtfStr As String = fio.ReadFileConts(sFilePath)
        Try
            'PC内にキーを保持している
            Dim oRKSoft As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(SOFT_KEY_NM, False)
            Dim oRKComp As Microsoft.Win32.RegistryKey = oRKSoft.OpenSubKey(COMP_KEY_NM, False)
            If IsNothing(oRKComp) Then
                ' Used when the company key is not directly under SOFTWARE. If neither key exists,
                ' the later calls fail inside the Try and are reported as a bad install.
                oRKComp = oRKSoft.OpenSubKey(SOFT_KEY_NM_SUB, False).OpenSubKey(COMP_KEY_NM, False)
            End If
            ' Opened writable so that a newly accepted key can be saved below.
            Dim oRKPrdcSE As Microsoft.Win32.RegistryKey = oRKComp.OpenSubKey(PRODUCT_KEY_NM_SE, True)
            Dim sCrtfKey As String = oRKPrdcSE.GetValue(CERTIFY_KEY_NM)
            If IsNothing(sCrtfKey) Then
                sCrtfKey = ""
            End If

            Dim bCrtf As Boolean = False

            ' An empty stored key goes straight to the prompt without an error message. A rejected
            ' stored key shows BAD_LICENSE first.
            If 0 < sCrtfKey.Length Then
                If pChkLicense(sCrtfStr, sCrtfKey) Then
                    bCrtf = True
                Else
                    CMsgMgr.ViewErr(CMainMsgRes.BAD_LICENSE)
                End If
            End If

            If Not bCrtf Then
                'Get certifiy info.
                Dim fc As New FCertify
                fc.ViewModal()
                If fc.Canceled Then
                    CMsgMgr.ViewErr(CMainMsgRes.CANNOT_CERTIFY)
                    Return False
                End If
                sCrtfKey = fc.GetKey()

                If pChkLicense(sCrtfStr, sCrtfKey) Then
                    ' The key is saved only after it passes validation, so later runs accept it
                    ' without a prompt.
                    oRKPrdcSE.SetValue(CERTIFY_KEY_NM, sCrtfKey)
                    CMsgMgr.ViewInfo(CMainMsgRes.CERTIFIED)
                Else
                    CMsgMgr.ViewErr(CMainMsgRes.BAD_LICENSE)
                    Return False
                End If
            End If

        Catch ex As Exception
            CMsgMgr.ViewErr(CMainMsgRes.BAD_INSTALL)
            CComAp.DmpErrLog("CMainCertify.ChkCertification:" & ex.Message)
            Return False
        End Try

        Return True
    End Function

    Private Shared Function pChkLicense(ByVal v_sLicenseStr As String, ByVal v_sCertifyKey As String) As Boolean

        ' Empty input is rejected before the native routine is called.
        If v_sLicenseStr.Length = 0 _
            Or v_sCertifyKey.Length = 0 _
            Then Return False

        If pChk(v_sLicenseStr, v_sCertifyKey) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub New()
    End Sub

End Class
