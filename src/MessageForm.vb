''' <summary>
''' A message dialog whose content and result pass through the shared o0MsbT state: the caller fills
''' in kind (nKnd), text (qMsg), title (qTtl), timeout (nTme) and focus choice (bFocYes) before
''' showing it. On load the result nRet is reset to 0. When the form is shown, aMsb_SetCon picks
''' colours, icon, sound and buttons from nKnd, and aMsb_FrmSiz sizes the window from the message.
''' Each button writes a result code into nRet and closes the form, so the caller reads nRet after
''' the dialog ends.
''' </summary>
Public Class MessageForm

#Region "-> Form/Controls"

#Region "[Form]"

    Private Sub MessageForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Resetting here means any close without a button, such as the timer or the window's close
        ' box, leaves a result of 0.
        o0MsbT.nRet = 0

        a_FrmHid(Me, True)
    End Sub

    Private Sub MessageForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        aMsb_SetCon()
        a_FrmCtr(Me, False)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

#End Region

#Region "[Control]"
    ''' <summary>
    ''' Width is 650 when the kind is -2 or any line is longer than 50 by n_LenB, otherwise 450. The
    ''' row count starts at the number of lines and adds nSiz \ 90 for each long line. Example:
    ''' three lines, one of length 200, gives width 650 and rows 3 + 2 = 5.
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

        ' The loop reads indices 1 through nCol of the array that a_ClpAryRow fills.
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

        ' Select Case takes the first matching band, so 21 rows gives 600, 22 or more gives 650,
        ' and fewer than 5 gives 200.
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

        ' Kinds -2 and 2 share the question style. Any kind other than -2, 2, 3 or 4 gets the
        ' information style.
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

        ' For kind -2, Yes and No are placed from Cancel's current Left before Cancel itself moves
        ' 21 pixels left of OK, so this order must be kept. bFocYes chooses whether Yes or No gets
        ' focus.
        Select Case o0MsbT.nKnd
            Case -2   ' 確認系:-2（キャンセルあり）
                With BtnYes1
                    .Top = OkButton.Top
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
            ' Kind 2 keeps the designer's horizontal button positions and only aligns their Top
            ' with OK.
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

        ' nTme is in seconds and the interval is in milliseconds, so 5 gives 5000. The first tick
        ' closes the form. A value of zero or less shows no countdown.
        If o0MsbT.nTme > 0 Then
            With TimerLabel
                .Text = "ボタンをクリックしない場合、" + vbCrLf + o0MsbT.nTme.ToString & "秒後に自動的に閉じます。"
                .Visible = True
            End With
            With CloseTimer
                .Interval = 1000 * o0MsbT.nTme
                .Enabled = True
            End With
        End If

        ' The size is applied after the content is set up.
        Width = nWid
        Height = nHei

        Text = o0MsbT.qTtl
        TopMost = True
    End Sub
#End Region

#Region "[Button]"
    ''' <summary>
    ''' Result codes are Cancel 3 and No 2, while OK and Yes both return 1.
    ''' </summary>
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
    Private Sub CloseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTimer.Tick
        Close()
    End Sub
#End Region

#End Region

End Class
