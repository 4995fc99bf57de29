Imports System.Web   ' UrlEncodeを使用しない場合はコメントアウト

Imports FileHelper

Public Class MessageForm

#Region "Dialog/Mail/Url"

    ''' <summary>
    ''' The result is ignored; the error dialog closes itself after 30 seconds.
    ''' </summary>
    Public Sub a_ErrDsp(ByVal nErr As Integer, ByVal qDsp As String, ByVal qErr As String)

        q0Msg = vbTab & qDsp & "です。" + vbCrLf + vbCrLf + "　＜ご不便をおかけして申し訳ございません＞" + vbCrLf + vbCrLf +
                "エラー内容(" & nErr & ")： " & qErr & vbCrLf + vbCrLf + "　お手数ですが、エラー原因の除去をお願いいたします。"
        q0Ttl = "■ " & qDsp & " ■"
        n0Dmy = n_MsgBox(4, q0Msg, q0Ttl, 30)
    End Sub

    Public Sub a_MailExe(ByVal qAdrTo As String, ByVal qAdrCc As String, ByVal qAdrBcc As String, ByVal qSubject As String, ByVal qBody As String, ByVal qMsg As String)
        Dim qTtl As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        ' Subject and body are percent-encoded in Shift_JIS. The addresses are put into the mailto
        ' string unencoded.
        qSubject = System.Web.HttpUtility.UrlEncode(qSubject, enc)
        qBody = System.Web.HttpUtility.UrlEncode(qBody, enc)

        If qMsg <> "" Then
            q0Msg = qMsg
            qTtl = "■ メーラー起動 ■"
            ' Any result but Yes, including a timeout, skips starting the mailer.
            If n_MsgBox(2, q0Msg, qTtl) <> 1 Then
                Exit Sub
            End If
        End If
        System.Diagnostics.Process.Start(String.Format("mailto:{0}?subject={1}&body={2}&cc={3}&bcc={4}",
                                                       qAdrTo, qSubject, qBody, qAdrCc, qAdrBcc))
    End Sub

    ''' <summary>
    ''' A timeout counts as No, so no retry happens.
    ''' </summary>
    Public Function b_ErrRetry(ByVal nErr As Integer, ByVal qDsp As String, ByVal qErr As String) As Boolean
        Dim bPrc As Boolean = False

        q0Msg = vbTab & qDsp & "です。" + vbCrLf + vbCrLf + "　＜ご不便をおかけして申し訳ございません＞" + vbCrLf + vbCrLf +
                "エラー内容(" & nErr & ")： " & qErr + vbCrLf + vbCrLf + "再試行しますか？"
        q0Ttl = "■ " & qDsp & " ■"
        If n_MsgBox(2, q0Msg, q0Ttl) = 1 Then
            bPrc = True
        End If
        Return bPrc
    End Function

    ''' <summary>
    ''' True when nothing changed. A timeout counts as No and returns False.
    ''' </summary>
    Public Function b_UnloadCnf(ByVal bChg As Boolean, Optional ByRef qDsp As String = "終了してよろしいですか？") As Boolean
        Dim nBtn As Integer
        Dim bPrc As Boolean = True
        Dim qMsg As String = "データが変更されています。" + vbCrLf + vbCrLf + qDsp
        Dim qTtl As String = "■ 確認 ■"

        If bChg Then   ' 変更あり
            q0Msg = qMsg
            q0Ttl = qTtl
            nBtn = n_MsgBox(2, q0Msg, q0Ttl)
            If nBtn <> 1 Then
                bPrc = False
            Else
                bPrc = True
            End If
        End If
        Return bPrc
    End Function


    ''' <summary>
    ''' Returns False only when Process.Start throws. Declining or timing out the prompt still
    ''' returns True.
    ''' </summary>
    Public Function b_UrlExe(ByVal qUrl As String, ByVal qMsg As String, Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        Dim bRet As Boolean = True

        If qMsg <> "" Then
            q0Msg = qMsg
            q0Ttl = "■ ブラウザ起動 ■"
            If n_MsgBox(2, q0Msg, q0Ttl) <> 1 Then
                GoTo ExitSub
            End If
        End If
        Try
            System.Diagnostics.Process.Start(qUrl)
        Catch ex As Exception
            ' Err() is filled by the catch, so Number and Description come from the caught
            ' exception.
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            bRet = False
        End Try
ExitSub:
        Return bRet
    End Function

    ''' <summary>
    ''' Shows the dialog and returns the pressed button: 1 = Yes/OK, 2 = No, 3 = Cancel, 0 = closed
    ''' by the timer or the title bar. nKnd -2 gives Yes/No/Cancel, 2 Yes/No, 3 warning, 4 error,
    ''' anything else information with OK.
    ''' </summary>
    Public Function n_MsgBox(ByVal nKnd As Integer, ByVal qMsg As String, ByVal qTtl As String, _
                                Optional ByVal nTme As Integer = 30, Optional ByVal bFocYes As Boolean = True) As Integer
        Dim nRet As Integer = 0

        ' The form reads its settings from o0MsbT and writes the result back there, so they must
        ' be stored before ShowDialog and read after it.
        With o0MsbT
            .nKnd = nKnd
            .qMsg = qMsg
            .qTtl = qTtl
            .nTme = nTme
            .bFocYes = bFocYes
            .nRet = 0
        End With
        Dim sMsb As New MessageForm
        With sMsb
            ' Show前に以下の処理を行うと競合する可能性
            ' 解決方法
            ' <MessageForm.Shown>イベントに変更

            .Cursor = System.Windows.Forms.Cursors.WaitCursor
            .ShowDialog()
            .Dispose()
        End With

        ' Still 0 unless a button was clicked, because Load resets nRet.
        nRet = o0MsbT.nRet

        Return nRet
    End Function

    ''' <summary>
    ''' Returns -1 for Yes and -2 for No or when nothing changed. Returns 0 for Cancel and also when
    ''' the countdown closes the dialog.
    ''' </summary>
    Public Function n_UnloadCnf(ByVal bChg As Boolean, Optional ByRef qDsp As String = "保存") As Integer
        Dim nBtn As Integer
        Dim qMsg As String
        Dim qTtl As String
        Dim nRet As Integer = -2

        qMsg = "データが変更されています。" + vbCrLf + vbCrLf + qDsp + "しますか？" + vbCrLf + vbCrLf + "（現在の処理に戻る場合は ［キャンセル］をクリックしてください）"
        qTtl = "■ " & qDsp & "確認 ■"

        If bChg Then   ' 変更あり
            q0Msg = qMsg
            q0Ttl = qTtl
            nBtn = n_MsgBox(-2, q0Msg, q0Ttl)
            ' The -1/-2 mapping is not the n_MsgBox button code, so callers must not compare
            ' against 1 or 2.
            If nBtn = 1 Then
                nRet = -1
            ElseIf nBtn = 2 Then
                nRet = -2
            Else
                nRet = 0
            End If
        End If
        Return nRet
    End Function


#End Region

#Region "-> Form/Controls"

#Region "[Form]"

    Private Sub zMsb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        o0MsbT.nRet = 0

        a_FrmHid(Me, True)
    End Sub

    Private Sub zMsb_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        aMsb_SetCon()
        a_FrmCtr(Me, False)
        ' Undoes the WaitCursor that n_MsgBox sets before ShowDialog.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

#End Region

#Region "[Control]"
    ''' <summary>
    ''' Width is 650 for nKnd -2 or any line longer than 50, else 450. Height comes from the row
    ''' count. For example, 3 lines with one of length 200 give nRow = 3 + 200 \ 90 = 5, so 650 x
    ''' 250.
    ''' </summary>
    Private Sub aMsb_FrmSiz(ByRef nRetWid As Integer, ByRef nRetHei As Integer)
        Const bZnk = True

        Dim bSiz As Boolean = False
        Dim nCol As Integer = 0
        Dim nSiz As Integer = 0
        Dim nRow As Integer = 0
        Dim I As Integer = 0
        Dim qMsg() As String = New String(0) {}

        If o0MsbT.nKnd = -2 Then
            bSiz = True
        End If

        a_ClpAryRow(o0MsbT.qMsg, nCol, qMsg)
        nRow = nCol

        ' The loop starts at 1, so element 0 of qMsg is never read.
        For I = 1 To nCol
            nSiz = n_LenB(qMsg(I))

            If nSiz > 50 Then       'largeSiz
                bSiz = True
                nRow = nRow + nSiz \ 90
            End If
        Next

        If bSiz = bZnk Then
            nRetWid = 650
        Else
            nRetWid = 450
        End If

        Select Case nRow
            Case 5 To 6
                nRetHei = 250
            Case 7 To 9
                nRetHei = 300
            Case 10 To 12
                nRetHei = 350
            Case 13 To 15
                nRetHei = 400
            Case 16 To 18
                nRetHei = 450
            Case 19 To 21
                nRetHei = 600
            ' 21 is already matched by 19 To 21, so this branch takes 22 and up.
            Case Is >= 21
                nRetHei = 650
            Case Else
                nRetHei = 200
        End Select

    End Sub
    Private Sub aMsb_SetCon()
        Dim nHei As Integer = 0
        Dim nWid As Integer = 0

        ' 幅・高さを取得
        aMsb_FrmSiz(nWid, nHei)

        Select Case o0MsbT.nKnd
            Case -2, 2   ' 確認系
                BackColor = Color.Honeydew
                With QuestionIcon    ' ? マーク
                    .Dock = DockStyle.Fill
                    .Visible = True
                End With
                System.Media.SystemSounds.Question.Play()

            Case 3   ' 注意/警告系
                BackColor = Color.OldLace
                With WarningIcon    ' ！マーク
                    .Dock = DockStyle.Fill
                    .Visible = True
                End With
                System.Media.SystemSounds.Exclamation.Play()

            Case 4   ' エラー系
                BackColor = Color.MistyRose
                With PicErr1    ' ｘマーク
                    .Dock = DockStyle.Fill
                    .Visible = True
                End With
                System.Media.SystemSounds.Hand.Play()

            Case Else  ' 入力・インフォメーション (i)
                BackColor = Color.AliceBlue
                With InfoIcon    ' iマーク
                    .Dock = DockStyle.Fill
                    .Visible = True
                End With
                System.Media.SystemSounds.Asterisk.Play()
        End Select

        With MessageLabel
            .Dock = DockStyle.Fill
            .Text = o0MsbT.qMsg
        End With

        Select Case o0MsbT.nKnd
            Case -2   ' 確認系:-2（キャンセルあり）
                With BtnYes1
                    .Top = OkButton.Top
                    ' Yes takes Cancel's designer position before Cancel is moved. Reordering
                    ' these blocks would put Yes at Cancel's new spot. From the designer values,
                    ' Yes sits at 408, No at 408 + 104 + 6 = 518, and Cancel at 664 - 21 = 643.
                    .Left = BtnCan1.Left
                    .Visible = True
                    If o0MsbT.bFocYes Then .Focus()
                End With
                With BtnNon1
                    .Top = OkButton.Top
                    .Left = BtnCan1.Left + BtnYes1.Width + 6
                    .Visible = True
                    If Not o0MsbT.bFocYes Then .Focus()
                End With
                With BtnCan1
                    .Left = OkButton.Left - 21
                    .Visible = True
                End With
            Case 2   ' 確認系:2
                With BtnYes1
                    .Top = OkButton.Top
                    .Visible = True
                    If o0MsbT.bFocYes Then .Focus()
                End With
                With BtnNon1
                    .Top = OkButton.Top
                    .Visible = True
                    If Not o0MsbT.bFocYes Then .Focus()
                End With
            Case Else
                OkButton.Visible = True
                OkButton.Focus()
        End Select

        ' A zero or negative nTme shows no countdown and never auto-closes. The label text is
        ' fixed and does not count down.
        If o0MsbT.nTme > 0 Then
            With TimerLabel
                .Text = "ボタンをクリックしない場合、" + vbCrLf + o0MsbT.nTme.ToString & "秒後に自動的に閉じます。"
                .Visible = True
            End With
            With CloseTimer
                ' Seconds to milliseconds: 30 gives 30000.
                If o0MsbT.nTme > 0 Then .Interval = 1000 * o0MsbT.nTme
                .Enabled = True
            End With
        End If

        ' Set after the buttons are placed, so the right-anchored buttons move with the new width.
        Width = nWid
        Height = nHei

        Text = o0MsbT.qTtl
        TopMost = True
    End Sub
#End Region

#Region "[Button]"
    Private Sub BtnCan1_Click(sender As System.Object, e As System.EventArgs) Handles BtnCan1.Click
        o0MsbT.nRet = 3
        Close()
    End Sub
    Private Sub BtnNon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNon1.Click
        o0MsbT.nRet = 2
        Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        o0MsbT.nRet = 1
        Close()
    End Sub

    Private Sub BtnYes1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYes1.Click
        o0MsbT.nRet = 1
        Close()
    End Sub
#End Region

#Region "[Timer]"
    ''' <summary>
    ''' Fires once and closes without setting nRet, so callers get 0.
    ''' </summary>
    Private Sub CloseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTimer.Tick
        Close()
    End Sub
#End Region

#End Region

End Class
