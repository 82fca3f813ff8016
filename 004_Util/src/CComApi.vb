' Brings a process's main window to the front through user32: ShowWindow with SW_NORMAL restores
' it, then SetForegroundWindow activates it. ShowPrevProcess applies this to another running copy
' of the current program.
Imports System.Runtime.InteropServices


Public Class CComApi

    'ウィンドウの表示(restore)コマンド取得に使う定数(今回は"SW_NORMAL(通常値)"のみ定義)
    Private Const SW_NORMAL = 1

    'ShowWindowのoverload定義(引数でプロセスのウィンドウと表示の切替えを指定し、
    '表示に成功すると1が返る。)
    <DllImport("USER32.DLL", CharSet:=CharSet.Auto)> _
    Private Shared Function ShowWindow( _
            ByVal hWnd As IntPtr, _
            ByVal nCmdShow As Integer) As Integer
    End Function


    'SetForegroundWindowのoverload定義(引数のウィンドウをアクティブにする。成功
    'すると0以外が返る)
    <DllImport("USER32.DLL", CharSet:=CharSet.Auto)> _
    Private Shared Function SetForegroundWindow( _
            ByVal hWnd As IntPtr) As Boolean
    End Function


    Public Shared Sub OpenProcessWithForeground(ByVal v_oProcess As Process)
        ' Each call sits in its own Try, so activation is still attempted when the restore call
        ' throws.
        Try
            'メインウィンドウの表示状態を切替える
            ShowWindow(v_oProcess.MainWindowHandle, SW_NORMAL)
        Catch ex As Exception
            '古い情報が残ってる場合エラーになる。無視。原因不明。
        End Try
        Try
            'メインウィンドウをアクティブにする
            SetForegroundWindow(v_oProcess.MainWindowHandle)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function ShowPrevProcess() As Boolean

        Dim oProcessCur As Process = Process.GetCurrentProcess()
        ' Every process that shares the current process name is returned, this one included. The
        ' Id check skips the caller and the first other match wins, so True means another instance
        ' was found and brought forward.
        Dim procArry() As Process = Process.GetProcessesByName(oProcessCur.ProcessName)
        Dim iIdCur As Integer = oProcessCur.Id

        For Each oProcess As Process In procArry
            If oProcess.Id <> iIdCur Then
                'メインウィンドウの表示状態を切り替える。
                ShowWindow(oProcess.MainWindowHandle, SW_NORMAL)
                'メインウィンドウをアクティブにする
                SetForegroundWindow(oProcess.MainWindowHandle)
                Return True
            End If
        Next
        Return False
    End Function

End Class
