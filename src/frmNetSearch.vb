' Scans IPv4 addresses for devices and collects the ones that answer as SDM, with their names,
' into foundIPs and foundINs. The load handler calls QueueAddresses in count-only mode to size the
' progress bar, then starts the background worker. The worker calls it again to queue PingIP on
' the thread pool for each address. Every PingIP reports progress, and the UI-thread handler
' decrements restCnt. The worker waits for restCnt to reach zero, and completion closes the form.
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.ComponentModel

Imports DockingE2.General
Imports DockingE2.Gas.SMUSBVIEW


Public Class frmNetSearch

    Friend regIPs As New System.Collections.ArrayList
    Friend foundIPs As New System.Collections.ArrayList
    Friend regINs As New System.Collections.ArrayList
    Friend foundINs As New System.Collections.ArrayList
    Friend AddressGroup As New System.Collections.ArrayList
    Dim hostname As String
    Dim adrList As IPAddress()

    Dim findCnt As Integer
    ''' <summary>
    ''' Cleared by the abort button; queued pings that start afterwards skip the network call but
    ''' still report, so the scan still drains.
    ''' </summary>
    Dim running As Boolean '終了ボタンが押されたとき処理を止めるために必要
    Dim logs As New System.Collections.ArrayList
    ''' <summary>
    ''' Number of queued pings whose progress report has not yet been handled.
    ''' </summary>
    Dim restCnt As Integer
    ''' <summary>
    ''' Index of the first entry in logs that has not yet been written to the application log.
    ''' </summary>
    Dim logCnt As Integer

    Private Sub frmNetSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        hostname = System.Net.Dns.GetHostName()
        adrList = System.Net.Dns.GetHostAddresses(hostname)

        Me.Font = g_Setting.Font
        ' The count-only pass must walk exactly the same addresses as the queueing pass, or the
        ' progress bar maximum will not match the number of reports.
        QueueAddresses(True)

        ProgressBar1.Value = 0
        ProgressBar1.Maximum = restCnt
        findCnt = 0
        lblFound.Text = "0" + g_ClsAppMessage.GetMessage("foundMsg")
        foundIPs.Clear()
        foundINs.Clear()
        logCnt = 0
        running = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub
    '------------------------------------------------------------------------------------
    'スレッド操作
    '------------------------------------------------------------------------------------
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            QueueAddresses(False)
            Debug.Print("ThreadPoolQueueing End.")
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

        ' Polls every 100 ms until each queued ping has reported, so RunWorkerCompleted, which
        ' closes the form, fires only after the scan has drained.
        While restCnt > 0
            System.Threading.Thread.Sleep(100)
        End While
    End Sub

    Sub QueueAddresses(ByVal CountOnly As Boolean)
        Dim d As WaitCallback = Nothing

        Dim ips As System.Collections.ArrayList
        Dim lips As System.Collections.ArrayList


        Dim i As Integer
        Dim j As Integer
        Dim ln As String
        Dim bytes As Byte()
        Dim b As Byte
        Dim ipaddrstr As String
        Dim strIPs As String
        Dim ip As IPAddress

        Try
            If CountOnly = False Then
                d = New WaitCallback(AddressOf PingIP)
            End If

            ips = New ArrayList

            lips = New ArrayList

            'ADD 2010.5.19 CDA Debug メソッド実行中回数保持
            restCnt = 0

            For i = 0 To regIPs.Count - 1
                strIPs = CStr(regIPs(i))
                ips.Add(strIPs)
                If CountOnly = False Then
                    System.Threading.ThreadPool.QueueUserWorkItem(d, strIPs)
                End If
                Interlocked.Increment(restCnt)  'ADD 2010.5.19 CDA Debug メソッド実行中回数保持
            Next

            'ローカルのサブネットからPingしたらいかんだろ
            '検出後リモートから承認要求をかけても届かない可能性がある


            For Each ip In adrList
                If ip.AddressFamily = AddressFamily.InterNetwork Then

                    Debug.Print(ip.ToString())

                    bytes = ip.GetAddressBytes()

                    ' Builds the first three octets of each local IPv4 address. All 255 hosts from
                    ' .0 to .254 go into lips, so wildcard groups skip the local subnets here and
                    ' the last loop scans them instead.
                    ipaddrstr = bytes(0) & "." & bytes(1) & "." & bytes(2) & "."

                    b = 0
                    Do
                        ln = ipaddrstr & CType(b, String)
                        lips.Add(ln)
                        ' After 254 is added, b becomes 255 and the loop ends, so the Byte never
                        ' wraps past 255.
                        b += CType(1, Byte)
                    Loop Until b > 254
                End If
            Next

            For i = 0 To AddressGroup.Count - 1
                For j = 0 To 254
                    ln = AddressGroup(i).ToString().Replace("*", CType(j, String))
                    If ips.Contains(ln) OrElse lips.Contains(ln) Then
                    Else
                        ips.Add(ln)
                        If CountOnly = False Then
                            System.Threading.ThreadPool.QueueUserWorkItem(d, ln)
                        End If
                        Interlocked.Increment(restCnt)  'ADD 2010.5.19 CDA Debug メソッド実行中回数保持
                    End If
                Next
            Next


            For Each ip In adrList
                If ip.AddressFamily = AddressFamily.InterNetwork Then
                    Debug.Print(ip.ToString())
                    '液生ブリッジがいればその3byte目をゲットして当該サブネットから順次追加
                    bytes = ip.GetAddressBytes()
                    ipaddrstr = bytes(0) & "." & bytes(1) & "." & bytes(2) & "."
                    b = 0
                    Do
                        If Not b = bytes(3) Then
                            ln = ipaddrstr & CType(b, String)
                            If ips.Contains(ln) Then
                            Else
                                If CountOnly = False Then
                                    System.Threading.ThreadPool.QueueUserWorkItem(d, ln)
                                End If
                                Interlocked.Increment(restCnt)  'ADD 2010.5.19 CDA Debug メソッド実行中回数保持
                            End If
                        End If
                        b += CType(1, Byte)
                    Loop Until b > 254
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Sub

    Public Sub PingIP(ByVal IP As String)
        Dim rc As Integer = -1
        Dim status As PingSdmStatus
        Dim iname As String
        Try
            If running Then
                iname = ""
                status = PingSDM(IP, iname, Nothing)
                If status = PingSdmStatus.IsSdm Then
                    ' Both lists are filled under one lock, so an address and its name keep the
                    ' same index.
                    SyncLock foundIPs
                        rc = foundIPs.Add(IP)
                        foundINs.Add(iname)
                    End SyncLock
                End If
                'SMSPがおるかおらんかログに
                SyncLock logs
                    logs.Add(IP & " " & iname & " " & PingSdmMsg(status))
                End SyncLock
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            ' Every call reports exactly once, even when skipped or failed. rc stays -1 unless the
            ' address was found, in which case it holds the non-negative index returned by Add.
            BackgroundWorker1.ReportProgress(rc)
        End Try
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        btnAbort.Enabled = False
        running = False
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Dim rc As Integer = e.ProgressPercentage
        ' Runs on the UI thread for every report, whether or not the scan was aborted, so restCnt
        ' can still reach zero.
        Interlocked.Decrement(restCnt)  'ADD 2010.5.19 CDA Debug メソッド実行中回数保持

        If running Then
            ProgressBar1.Value += 1

            SyncLock logs
                ' Writes any new log entries in the order the worker threads added them.
                While logs.Count > logCnt
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, CType(logs(logCnt), String))
                    logCnt = logCnt + 1
                End While
            End SyncLock
        End If

        ' A non-negative value means PingIP found a device, so the found count is updated even
        ' after an abort.
        If rc >= 0 Then
            findCnt = findCnt + 1
            lblFound.Text = CStr(findCnt) & g_ClsAppMessage.GetMessage("foundMsg")
        End If

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Me.Close()
    End Sub

End Class
