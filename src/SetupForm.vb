''' <summary>
''' A setup form that installs or updates an application by copying a source folder under the
''' application path into a target folder. Load hides the form and sets its title. Shown fills the
''' controls from the registry folder and the setup kind, then starts InitialTimer, which checks the
''' folder once against the default. The enter button sends kind "u" to the update routine and every
''' other kind to the install routine; both share the copy, shortcut, sub-folder and save steps and
''' report the result. SetupFileStore.CurrentSetup and the shared q0Msg, q0Ttl and n0Dmy values
''' carry state between the routines.
''' </summary>
Public Class SetupForm

#Region "◆ 宣言 ◆"

    Const z2FrmTtl As String = "セットアップ"
    ''' <summary>
    ''' Number of sub-folder slots (qFolSub1 to qFolSub9) walked by both copy loops. The Select in
    ''' each loop has cases only for 1 to 9. A larger value would reuse the previous slot's name for
    ''' the extra passes.
    ''' </summary>
    Const z2FolSubS As Integer = 9

#End Region


#Region "◆ フォーム ◆"

    ''' <summary>
    ''' The form stays hidden and only its title is set here. Controls are filled in Shown, and the
    ''' form is centred only after that.
    ''' </summary>
    Private Sub SetupForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        '★非表示
        a_FrmHid(Me, True)

        'プロパティ設定
        aSup_Prp()

    End Sub
    ''' <summary>
    ''' Order matters here: the controls are filled before the form is centred. The timer starts
    ''' last, so the folder-check dialog opens only after the form is visible.
    ''' </summary>
    Private Sub SetupForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'データ設定
        aSup_SetCon()

        '★中央配置
        a_FrmCtr(Me, False)

        'タイマー開始
        InitialTimer.Enabled = True

        'カーソル初期化
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub BtnChg1_Click(sender As Object, e As EventArgs) Handles BtnChg1.Click

        aSup_ChgFol()

    End Sub
    Private Sub BtnEnt1_Click(sender As Object, e As EventArgs) Handles BtnEnt1.Click

        ' aSup_Ent closes the form itself after install or update, whether it succeeded or failed.
        aSup_Ent()

    End Sub
    Private Sub BtnEsc1_Click(sender As Object, e As EventArgs) Handles BtnEsc1.Click

        '閉じる
        Me.Close()

    End Sub


    Private Sub InitialTimer_Tick(sender As Object, e As EventArgs) Handles InitialTimer.Tick

        ' aSup_FolChk turns the timer off as its first step, so this tick acts only once per
        ' start.
        aSup_FolChk()

    End Sub

    Private Sub TxtFol1_GotFocus(sender As Object, e As EventArgs) Handles TxtFol1.GotFocus

        ' Text is highlighted on focus only once the folder has been unlocked for editing.
        If TxtFol1.ReadOnly = False Then

            '★反転
            a_TxtRev(TxtFol1)

        End If

    End Sub
    Private Sub TxtFol1_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtFol1.KeyDown

        ' F2 is handled only while the folder is editable. All other keys reach the text box
        ' unchanged.
        Select Case e.KeyCode

            Case Keys.F2
                If TxtFol1.ReadOnly = False Then

                    '★最終フォルダー名を反転
                    a_TxtF02(TxtFol1, e)

                End If

            Case Else

        End Select

    End Sub

#End Region


#Region "◆ サブルーチン/処理 ◆"

    ''' <summary>
    ''' After three OK answers and one notice, the folder text box becomes editable, turns yellow
    ''' and takes focus. The change button is then disabled, so the sequence cannot run again while
    ''' the form is open.
    ''' </summary>
    Private Sub aSup_ChgFol()

        '推奨確認
        q0Msg = "フォルダーですが、特殊な事情がない限り 変更されないことを強くおすすめいたします。" & vbCrLf & vbCrLf &
                "それでも変更しますか？"
        q0Ttl = "■ フォルダー変更 ■"
        ' Each of the three confirmations aborts on any answer other than OK. The folder becomes
        ' editable only if all three are accepted.
        If MessageDialog.n_MsgBox(2, q0Msg, q0Ttl, 10, False) <> vbOK Then

            '解除
            Exit Sub
        End If

        '注意確認
        q0Msg = "フォルダーを変更しますと、トラブルが発生する確率が非常に高くなります。" & vbCrLf & vbCrLf &
                "その場合は自己責任となります。" & vbCrLf & vbCrLf &
                "それでも変更しますか？"
        q0Ttl = "■ フォルダー変更 ■"
        If MessageDialog.n_MsgBox(2, q0Msg, q0Ttl, 10, False) <> vbOK Then

            '解除
            Exit Sub
        End If

        '最終確認
        q0Msg = "変更するとしましても、Program Files 等の Windows 関連フォルダーは 絶対に回避してください。" & vbCrLf &
                "（エラーが頻出いたします！）" & vbCrLf & vbCrLf &
                "最終確認ですが、それでも変更しますか？"
        q0Ttl = "■ フォルダー変更 ■"
        If MessageDialog.n_MsgBox(2, q0Msg, q0Ttl, 30, False) <> vbOK Then

            '解除
            Exit Sub
        End If

        '注意情報
        q0Msg = "それでは、フォルダーを編集可能にいたします。"
        q0Ttl = "■ フォルダー変更 ■"
        ' This is only a notice; its return value is stored in n0Dmy and not used.
        n0Dmy = MessageDialog.n_MsgBox(3, q0Msg, q0Ttl, 30, True)

        '許可
        With TxtFol1
            ' Clearing ReadOnly also turns on the GotFocus highlight and the F2 handling in the
            ' text-box handlers above.
            .ReadOnly = False
            .BackColor = Color.LightYellow
            .Focus()
        End With

        'ボタン制御
        BtnChg1.Enabled = False

    End Sub

    Private Sub aSup_Ent()

        '選択によって実行
        Select Case SetupFileStore.CurrentSetup.Kind
            ' Only the exact value "u" selects update. Any other Kind, including an empty one,
            ' installs.
            Case "u"    '更新
                aSup_EntU()
            Case Else   'インストール
                aSup_EntI()
        End Select

        '閉じる
        Me.Close()

    End Sub
    ''' <summary>
    ''' Install flow: create the target folder, copy the source folder's files, make the chosen
    ''' shortcuts, copy each named sub-folder, then save the list. Each failing helper fills n1Err
    ''' and q0Err and jumps to PrcEnd. bokPrc becomes True only after SaveSetuuList succeeds.
    ''' </summary>
    Private Sub aSup_EntI()

        'インストール

        Const zckPrc As Boolean = True

        Dim bokPrc As Boolean = False
        Dim n1Err As Integer = 0
        Dim q0Err As String = ""
        Dim q1FolSub As String = ""

        Dim q1FolOrg As String = ""     '元フォルダー

        '表示（情報）
        With ProgressLabel
            .Text = "インストール中です・・・"
            .Visible = True
            ' Refresh paints the label at once, because the copy that follows runs on the UI
            ' thread without pumping messages.
            .Refresh()
        End With

        'インストール先フォルダー取得
        SetupFileStore.CurrentSetup.CopyFolder = TxtFol1.Text.Trim

        '■ フォルダー複写
        Try
            ' CopyFolder was just overwritten with the trimmed text box value. Every path below,
            ' and the registry value written by bSup_MakFol, uses that edited folder.
            With SetupFileStore.CurrentSetup

                'フォルダー作成
                If bSup_MakFol(.CopyFolder, n1Err, q0Err) = False Then
                    ' bSup_MakFol keeps retrying until the folder exists or the user declines. It
                    ' returns False only on decline, with error number 10.
                    GoTo PrcEnd
                End If

                '元フォルダー
                q1FolOrg = q_AppPth(True) & .qFolOrg

                'フォルダー内のない限りを複写
                If b_FilCpyWil(True, q1FolOrg, "*.*", .CopyFolder, n1Err, q0Err) = False Then
                    ' The source is q_AppPth(True) joined with qFolOrg. Only files matching "*.*"
                    ' in that folder are copied by this call; sub-folders are handled by the loop
                    ' below.
                    GoTo PrcEnd
                End If

                'デスクトップリンク
                If DesktopIconCheckBox.Checked = True Then
                    ' A shortcut with the same file name on the desktop is overwritten by Save.
                    aSup_IcoDsk(qAppNme:=.qAppNme, qPthFil:=q_AddYen(.CopyFolder) & .ExeFile,
                                nSizWin:=1, qParMta:="", qFolWrk:="", qHotKey:="", qCmt:="")
                End If

                'スタートメニューにリンク作成
                If StartMenuCheckBox.Checked = True Then
                    ' The shortcut helpers swallow their own exceptions, so a failed shortcut
                    ' never fails the install. The uninstall shortcut below is always made,
                    ' whatever the check boxes show, and points to SetuuExeName inside CopyFolder.
                    aSup_SttMnu(qAppNme:=.qAppNme, qPthFil:=q_AddYen(.CopyFolder) & .ExeFile,
                                nSizWin:=1, qParMta:="", qFolWrk:="", qHotKey:="", qCmt:="")
                End If

                'アンインストールアイコン
                aSup_SttMnu(qAppNme:=.qAppNme & "アンインストール", qPthFil:=q_AddYen(.CopyFolder) & SetuuExeName,
                            nSizWin:=1, qParMta:="", qFolWrk:="", qHotKey:="", qCmt:="")

                '下位フォルダー作成
                For i As Integer = 1 To z2FolSubS

                    '下位フォルダー設定
                    Select Case i
                        ' Maps the loop index to its slot. For example, i = 3 reads qFolSub3.
                        Case 1 : q1FolSub = .qFolSub1
                        Case 2 : q1FolSub = .qFolSub2
                        Case 3 : q1FolSub = .qFolSub3
                        Case 4 : q1FolSub = .qFolSub4
                        Case 5 : q1FolSub = .qFolSub5
                        Case 6 : q1FolSub = .qFolSub6
                        Case 7 : q1FolSub = .qFolSub7
                        Case 8 : q1FolSub = .qFolSub8
                        Case 9 : q1FolSub = .qFolSub9
                    End Select

                    ' A slot holding "-" or nothing is skipped. For example, qFolSub4 = "-" makes
                    ' no folder and copies nothing for pass 4.
                    If q1FolSub = "-" OrElse q1FolSub = "" Then
                        Continue For
                    End If

                    'フォルダー作成
                    If bSup_MakFol(.CopyFolder & "\" & q1FolSub, n1Err, q0Err) = False Then
                        ' Sub-folder creation uses the same retry helper. It also stores the root
                        ' CopyFolder in the registry again, not this sub-folder.
                        GoTo PrcEnd
                    End If
                    ' The sub-folder is copied from the same-named sub-folder under q1FolOrg. For
                    ' example, a slot value of "data" copies from q1FolOrg\data to
                    ' CopyFolder\data.
                    If b_FilCpyWil(True, q_AddYen(q1FolOrg) & q1FolSub, "*.*", q_AddYen(.CopyFolder) & q1FolSub, n1Err, q0Err) = False Then
                        GoTo PrcEnd
                    End If
                Next

            End With

        Catch ex As Exception
            ' Inside Catch, Err holds the caught exception's number and description. These are
            ' shown in the error message the same way as errors returned by the helpers.
            With Err()
                n1Err = .Number
                q0Err = .Description
            End With
            ' Exceptions from the copy and shortcut steps join the same failure path as errors
            ' returned by the helpers. The save step is skipped.
            GoTo PrcEnd
        End Try

        '設定保存（連番１）
        If SetupFileStore.SaveSetuuList(n1Err, q0Err) Then
            ' The short pause keeps the progress label visible briefly after a successful save,
            ' before it is hidden.
            a_Sleep(1.0)
            bokPrc = True
        End If

' Reached on success and on every failure, so the progress label is always hidden before the
' result dialog.
PrcEnd:
        '非表示（情報）
        With ProgressLabel
            .Visible = False
            .Refresh()
        End With

        ' The success dialog appears only when bokPrc was set after the save. Every jump to PrcEnd
        ' leaves it False.
        If bokPrc = zckPrc Then

            '注意情報
            q0Msg = "インストールは無事完了しました。"
            q0Ttl = "■ インストール成功 ■"
            n0Dmy = MessageDialog.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

        Else

            '注意
            q0Msg = "エラーがありましたので、正常にインストールできませんでした。" & vbCrLf & vbCrLf &
                    "エラー内容（" & n1Err.ToString & "）：" & q0Err & vbCrLf & vbCrLf &
                    "エラー対策を行い、再度インストール処理を実行してください。"
            q0Ttl = "■ インストールエラー ■"
            ' The error text shows the number and description collected along the failing path.
            ' For example, a missing update executable shows (-1) with its message.
            n0Dmy = MessageDialog.n_MsgBox(4, q0Msg, q0Ttl, 30, True)

        End If

    End Sub
    ''' <summary>
    ''' Update follows the install flow, with two differences. It first requires ExeFile to exist in
    ''' CopyFolder, and it does not create the root folder before copying into it; sub-folders are
    ''' still made through bSup_MakFol.
    ''' </summary>
    Private Sub aSup_EntU()

        '更新

        Const zckPrc As Boolean = True

        Dim blkReg As Boolean = False
        Dim bokPrc As Boolean = False
        Dim n1Err As Integer = 0
        Dim q0Err As String = ""
        Dim q1FolSub As String = ""

        Dim q1FolOrg As String = ""     '元フォルダー
        Dim q3Exe As String = ""

        '表示（情報）
        With ProgressLabel
            .Text = " 更新中です・・・"
            .Visible = True
            .Refresh()
        End With

        '更新先フォルダー取得
        SetupFileStore.CurrentSetup.CopyFolder = TxtFol1.Text.Trim

        '■ フォルダー複写
        Try
            With SetupFileStore.CurrentSetup

                '実行ファイル
                q3Exe = q_AddYen(.CopyFolder) & .ExeFile

                'ファイルがある
                If b_Dir1(q3Exe, blkReg, n1Err, q0Err) = False Then
                    ' A False return from b_Dir1 is an error in the check itself, and the helper
                    ' fills the error values. Whether the file exists comes back in blkReg.
                    GoTo PrcEnd
                End If
                ' The file check succeeded but found no executable. This sets a local error of -1
                ' so the failure message can report it.
                If blkReg = False Then

                    'エラー
                    n1Err = -1
                    q0Err = "必要な実行ファイルがありません。"
                    GoTo PrcEnd
                End If

                '元フォルダー
                q1FolOrg = q_AppPth(True) & .qFolOrg

                'フォルダー内のない限りを複写
                If b_FilCpyWil(True, q1FolOrg, "*.*", .CopyFolder, n1Err, q0Err) = False Then
                    GoTo PrcEnd
                End If

                'デスクトップリンク
                If DesktopIconCheckBox.Checked = True Then
                    aSup_IcoDsk(qAppNme:=.qAppNme, qPthFil:=q_AddYen(.CopyFolder) & .ExeFile,
                                nSizWin:=1, qParMta:="", qFolWrk:="", qHotKey:="", qCmt:="")
                End If

                'スタートメニューにリンク作成
                If StartMenuCheckBox.Checked = True Then
                    aSup_SttMnu(qAppNme:=.qAppNme, qPthFil:=q_AddYen(.CopyFolder) & .ExeFile,
                                nSizWin:=1, qParMta:="", qFolWrk:="", qHotKey:="", qCmt:="")
                End If

                'アンインストールアイコン
                aSup_SttMnu(qAppNme:=.qAppNme & "アンインストール", qPthFil:=q_AddYen(.CopyFolder) & SetuuExeName,
                            nSizWin:=1, qParMta:="", qFolWrk:="", qHotKey:="", qCmt:="")

                '下位フォルダー作成
                For i As Integer = 1 To z2FolSubS

                    '下位フォルダー設定
                    Select Case i
                        Case 1 : q1FolSub = .qFolSub1
                        Case 2 : q1FolSub = .qFolSub2
                        Case 3 : q1FolSub = .qFolSub3
                        Case 4 : q1FolSub = .qFolSub4
                        Case 5 : q1FolSub = .qFolSub5
                        Case 6 : q1FolSub = .qFolSub6
                        Case 7 : q1FolSub = .qFolSub7
                        Case 8 : q1FolSub = .qFolSub8
                        Case 9 : q1FolSub = .qFolSub9
                    End Select

                    If q1FolSub = "-" OrElse q1FolSub = "" Then
                        Continue For
                    End If

                    'フォルダー作成
                    If bSup_MakFol(.CopyFolder & "\" & q1FolSub, n1Err, q0Err) = False Then
                        GoTo PrcEnd
                    End If
                    ' Copies source\name into CopyFolder\name for each named slot, the same as in
                    ' install.
                    If b_FilCpyWil(True, q_AddYen(q1FolOrg) & q1FolSub, "*.*", q_AddYen(.CopyFolder) & q1FolSub, n1Err, q0Err) = False Then
                        GoTo PrcEnd
                    End If
                Next

            End With

        Catch ex As Exception
            With Err()
                n1Err = .Number
                q0Err = .Description
            End With
            ' Caught exceptions go to the same failure message, with Err's number and description.
            GoTo PrcEnd
        End Try

        '設定保存（連番１）
        If SetupFileStore.SaveSetuuList(n1Err, q0Err) Then
            a_Sleep(1.0)
            bokPrc = True
        End If

PrcEnd:
        '非表示（情報）
        With ProgressLabel
            .Visible = False
            .Refresh()
        End With

        If bokPrc = zckPrc Then

            '注意情報
            q0Msg = "更新は無事完了しました。"
            q0Ttl = "■ 更新成功 ■"
            n0Dmy = MessageDialog.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

        Else

            '注意
            q0Msg = "エラーがありましたので、正常に更新できませんでした。" & vbCrLf & vbCrLf &
                    "エラー内容（" & n1Err.ToString & "）：" & q0Err & vbCrLf & vbCrLf &
                    "エラー対策を行い、再度更新処理を実行してください。"
            q0Ttl = "■ 更新エラー ■"
            n0Dmy = MessageDialog.n_MsgBox(4, q0Msg, q0Ttl, 30, True)

        End If

    End Sub

    ''' <summary>
    ''' CopyFolder still holds the default folder here, because only aSup_EntI and aSup_EntU
    ''' overwrite it with the text box value. Declining the dialog leaves the registry folder in the
    ''' text box.
    ''' </summary>
    Private Sub aSup_FolChk()

        'フォルダーパス違い確認

        Dim q0Set As String = SetupFileStore.CurrentSetup.CopyFolder

        'タイマー解除
        InitialTimer.Enabled = False

        ' TxtFol1 holds the folder read from the registry. A mismatch means an earlier install
        ' used a different folder than the current default. Any answer other than OK keeps the
        ' registry folder.
        If TxtFol1.Text = q0Set Then

            '合致
            Exit Sub
        End If

        '違い
        q0Msg = "指定フォルダーが、既定フォルダー（" & q0Set & "）ではありません。" & vbCrLf & vbCrLf &
                "既定フォルダーに戻しますか？" & vbCrLf & vbCrLf &
                "（既定フォルダーで問題ない場合は、［いいえ］でも大丈夫です）"
        q0Ttl = "■ 確認 ■"
        If MessageDialog.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> vbOK Then

            '解除
            Exit Sub
        End If

        '戻す
        TxtFol1.Text = q0Set

    End Sub

    ''' <summary>
    ''' Builds Desktop\&lt;qAppNme&gt;.lnk through the Windows Script Host shell object and points
    ''' it at qPthFil. A shortcut with the same name is replaced when saved.
    ''' </summary>
    Private Sub aSup_IcoDsk(qAppNme As String, qPthFil As String, nSizWin As Integer,
                            Optional qParMta As String = "",
                            Optional qFolWrk As String = "",
                            Optional qHotKey As String = "",
                            Optional qCmt As String = "")

        'デスクトップにアイコン作成

        Dim q3Lnk As String = ""

        Try
            'MEMO：参照からCOM参照で「Windows Script Host Object Model」を選択することで使えるようになる
            Dim oWsh As New IWshRuntimeLibrary.WshShell

            'パス
            q3Lnk = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & qAppNme & ".lnk"

            'ショートカットオブジェクト作成
            Dim oLnk As IWshRuntimeLibrary.IWshShortcut = CType(oWsh.CreateShortcut(q3Lnk), IWshRuntimeLibrary.IWshShortcut)
            With oLnk

                '実行ファイル指定
                .TargetPath = qPthFil

                '起動時のウィンドウ
                Select Case nSizWin
                    ' nSizWin selects the shortcut's window style: 2 maps to 3 (maximised), 3 maps
                    ' to 7 (minimised), and anything else maps to 1 (normal). Every caller here
                    ' passes 1.
                    Case 2
                        .WindowStyle = 3    '最大化
                    Case 3
                        .WindowStyle = 7    '最小化
                    Case Else
                        .WindowStyle = 1    '通常の大きさ
                End Select

                'オプション指定
                If qParMta <> "" Then .Arguments = " " & qParMta

                '作業フォルダー指定
                If qFolWrk <> "" Then .WorkingDirectory = qFolWrk

                'ショートカットキー
                If qHotKey <> "" Then .Hotkey = qHotKey

                'コメント
                If qCmt <> "" Then .Description = qCmt

                '保存
                .Save()
            End With

            '解放
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oLnk)
            ' The shortcut is released before the shell that created it.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oWsh)
            oLnk = Nothing
            oWsh = Nothing

        Catch ex As Exception
            ' Any failure, including COM errors, is dropped without a message, and the caller gets
            ' no sign of it.
            Exit Sub
        End Try

    End Sub

    Private Sub aSup_Prp()

        'プロパティ設定

        '★タイトル
        Me.Text = SetupFileStore.CurrentSetup.qAppNme & " セットアップ"

    End Sub
    ''' <summary>
    ''' Reads the folder stored under qAppId, "zzz", "app", the same entry bSup_MakFol writes, and
    ''' falls back to the default CopyFolder when it is blank. Colours, labels and message then
    ''' follow Kind: "u" for update, anything else for install. The text box starts read-only with
    ''' the chosen folder.
    ''' </summary>
    Private Sub aSup_SetCon()

        'データ設定

        Const zcpRed As Integer = 1
        Const zcpApp As String = "zzz"
        Const zcnApp As String = "app"

        Dim q1Fol As String = ""    'アプリ設定フォルダー
        Dim n2Len As Integer = 0
        Dim q2Par As String = ""

        'フォルダー取得
        b0Dmy = b_Reg(zcpRed, SetupFileStore.CurrentSetup.qAppId, zcpApp, zcnApp, q1Fol, n2Len, q2Par)

        '空
        If q1Fol.TrimEnd = "" Then

            'ない場合、カレントのフォルダー使用
            q1Fol = SetupFileStore.CurrentSetup.CopyFolder

        End If

        'フォルダー反映
        With SetupFileStore.CurrentSetup

            ' Uses the same "u" test as aSup_Ent, so the screen and the action taken always match.
            Select Case .Kind
                Case "u" '更新

                    '表示設定
                    Me.BackColor = Color.FromArgb(64, 64, 0)
                    BackgroundLabel.BackColor = Color.Olive

                    'インストールフォルダー名
                    FolderLabel.Text = "更新するフォルダー(&F)："

                    'フォーム位置変更なし
                    'フォームパス変更なし

                    'メッセージ変更
                    LblMsg1.Text = .qAppNme & "を更新するフォルダーを確認してください。"

                Case Else 'インストール

                    '表示設定
                    Me.BackColor = Color.FromArgb(0, 64, 0)
                    BackgroundLabel.BackColor = Color.DarkGreen

                    'インストールフォルダー名
                    FolderLabel.Text = "インストールするフォルダー(&F)："

                    'フォーム位置変更なし
                    'フォームパス変更なし

                    'メッセージ変更
                    LblMsg1.Text = .qAppNme & "をインストールするフォルダーを確認してください。"

                    'チェック不可
                    DesktopIconCheckBox.Enabled = False
                    ' In install mode the check boxes are locked, but aSup_EntI still reads their
                    ' Checked state to decide on shortcuts.
                    StartMenuCheckBox.Enabled = False

            End Select

        End With

        'セットアップフォルダー設定
        With TxtFol1
            ' The folder starts read-only. Only aSup_ChgFol unlocks it.
            .ReadOnly = True
            .BackColor = Color.Silver
            ' Shows the registry folder or the default. InitialTimer later offers to switch a
            ' differing folder back to the default.
            .Text = q1Fol
        End With

    End Sub
    ''' <summary>
    ''' Same steps as aSup_IcoDsk, but the .lnk goes into the user's Start Menu folder. It is used
    ''' for both the application shortcut and the uninstall shortcut.
    ''' </summary>
    Private Sub aSup_SttMnu(qAppNme As String, qPthFil As String, nSizWin As Integer,
                            Optional qParMta As String = "",
                            Optional qFolWrk As String = "",
                            Optional qHotKey As String = "",
                            Optional qCmt As String = "")

        'スタートメニュー（スタートメニュー）にアイコン作成

        Dim q3Lnk As String = ""

        Try
            'MEMO：参照からCOM参照で「Windows Script Host Object Model」を選択することで使えるようになる
            Dim oWsh As New IWshRuntimeLibrary.WshShell

            'パス
            q3Lnk = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\" & qAppNme & ".lnk"

            'ショートカットオブジェクト作成
            Dim oLnk As IWshRuntimeLibrary.IWshShortcut = CType(oWsh.CreateShortcut(q3Lnk), IWshRuntimeLibrary.IWshShortcut)
            With oLnk

                '実行ファイル指定
                .TargetPath = qPthFil

                '起動時のウィンドウ
                Select Case nSizWin
                    Case 2
                        .WindowStyle = 3    '最大化
                    Case 3
                        .WindowStyle = 7    '最小化
                    Case Else
                        .WindowStyle = 1    '通常の大きさ
                End Select

                'オプション指定
                If qParMta <> "" Then .Arguments = " " & qParMta

                '作業フォルダー指定
                If qFolWrk <> "" Then .WorkingDirectory = qFolWrk

                'ショートカットキー
                If qHotKey <> "" Then .Hotkey = qHotKey

                'コメント
                If qCmt <> "" Then .Description = qCmt

                '保存
                .Save()
            End With

            '解放
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oLnk)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oWsh)
            oLnk = Nothing
            oWsh = Nothing

        Catch ex As Exception
            ' Errors are dropped here as well, so a missing Start Menu shortcut does not stop
            ' install or update.
            Exit Sub
        End Try

    End Sub

#End Region


#Region "◆ 関数/処理 ◆"

    ''' <summary>
    ''' Loops until b_FolMak succeeds or the user declines the retry offered by b_ErrRetry. On
    ''' decline it returns False and sets nRetErr to 10.
    ''' </summary>
    Private Function bSup_MakFol(qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        'フォルダー作成

        Const zcbKot As Integer = 10   '戻り値（異常）

        ' After success, each call stores CurrentSetup.CopyFolder, not qFol, in the registry entry
        ' that aSup_SetCon reads. Sub-folder calls therefore rewrite the same root path.
        Dim bokPrc As Boolean = False
        Dim n1Err As Integer = 0            'エラー番号
        Dim q1Err As String = ""            'エラー文字列

        'フォルダー存在
        Do
            ' b_FolMak is called again on every pass, so a condition the user clears between tries
            ' can let the next pass succeed.
            If b_FolMak(qFol, n1Err, q1Err) Then

                '　正常
                Exit Do
            End If
            ' The empty Then branch means a True answer simply loops and retries.
            If MessageDialog.b_ErrRetry(n1Err, "ファイルエラー", q1Err) Then
            Else

                '異常終了
                nRetErr = zcbKot        '戻り値（異常）
                ' The function's default return value of False reaches the caller. qRetErr is not
                ' set here, so the caller's message shows 10 with whatever description it already
                ' held.
                Exit Function
            End If
        Loop

        '設定保存（連番２）
        With SetupFileStore.CurrentSetup

            'フォルダー設定
            b0Dmy = b_Reg(2, .qAppId, "zzz", "app", .CopyFolder, 0, "")
        End With

        '■ 終了
        bSup_MakFol = True

    End Function

#End Region

End Class
