''' <summary>
''' The installer's message dialogs: each shows a MessageForm and maps the button pressed.
''' </summary>
Module MessageDialog

#Region "Dialog/Mail/Url"

    ''' <summary>
    ''' Shows the error with dialog kind 4 and a time value of 30, and discards the result in n0Dmy,
    ''' so the caller carries on whichever way the dialog is closed.
    ''' </summary>
    Public Sub a_ErrDsp(ByVal nErr As Integer, ByVal qDsp As String, ByVal qErr As String)

        q0Msg = vbTab & qDsp & "です。" + vbCrLf + vbCrLf + "　＜ご不便をおかけして申し訳ございません＞" + vbCrLf + vbCrLf +
                "エラー内容(" & nErr & ")： " & qErr & vbCrLf + vbCrLf + "　お手数ですが、エラー原因の除去をお願いいたします。"
        q0Ttl = "■ " & qDsp & " ■"
        n0Dmy = n_MsgBox(4, q0Msg, q0Ttl, 30)
    End Sub

    ''' <summary>
    ''' When qMsg is not empty, the user is asked first, and the mail program starts only when the
    ''' dialog returns 1.
    ''' </summary>
    Public Sub a_MailExe(ByVal qAdrTo As String, ByVal qAdrCc As String, ByVal qAdrBcc As String, ByVal qSubject As String, ByVal qBody As String, ByVal qMsg As String)
        Dim qTtl As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        ' Subject and body are percent-encoded in Shift_JIS, a space as %20: in a mailto URI a "+"
        ' stays a plus sign. The addresses are put into the mailto string unencoded.
        qSubject = System.Web.HttpUtility.UrlEncode(qSubject, enc).Replace("+", "%20")
        qBody = System.Web.HttpUtility.UrlEncode(qBody, enc).Replace("+", "%20")

        If qMsg <> "" Then
            q0Msg = qMsg
            qTtl = "■ メーラー起動 ■"
            If n_MsgBox(2, q0Msg, qTtl) <> 1 Then
                Exit Sub
            End If
        End If
        ' The cc and bcc parameters are always appended, even when empty. Process.Start is not
        ' wrapped here, so a failure to start reaches the caller as an exception.
        System.Diagnostics.Process.Start(String.Format("mailto:{0}?subject={1}&body={2}&cc={3}&bcc={4}",
                                                       qAdrTo, qSubject, qBody, qAdrCc, qAdrBcc))
    End Sub

    ''' <summary>
    ''' Returns True only for a result of 1. Any other value gives False, including 0 when the form
    ''' closes without a button setting a result.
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
    ''' When bChg is False, no dialog is shown and the result is True. qDsp is only read, although
    ''' it is passed ByRef.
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
    ''' Declining the question returns True with nRetErr and qRetErr untouched, the same as a
    ''' successful start. False comes only from Process.Start throwing.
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
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            bRet = False
        End Try
ExitSub:
        Return bRet
    End Function

    Public Function n_MsgBox(ByVal nKnd As Integer, ByVal qMsg As String, ByVal qTtl As String, _
                                Optional ByVal nTme As Integer = 30, Optional ByVal bFocYes As Boolean = True) As Integer
        ' MessageForm reads these settings from the shared structure rather than from parameters.
        ' nRet is reset so that a form closed without a button returns 0, not the previous call's
        ' result.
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
            ' The form stays under the wait cursor until its Shown handler sets it back. The test
            ' driver waits for that change before it answers the form.
            .ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            ' The result survives because it lives in o0MsbT.
            .Dispose()
        End With

        Return o0MsbT.nRet
    End Function

    ''' <summary>
    ''' Maps the kind -2 dialog's result: 1 gives -1, 2 gives -2, and anything else gives 0. Without
    ''' changes it returns -2 and shows no dialog, so pressing button 2 looks the same to the
    ''' caller.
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

End Module
