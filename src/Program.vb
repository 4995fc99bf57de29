''' <summary>
''' Startup routine: clears the temporary folder, loads setup.lst through
''' SetupFileStore.LoadSetupInfo, then either shows a file-error message or runs SetupForm as a
''' modal dialog, and finally ends the application. SetupForm is shown only when the load returned
''' True.
''' </summary>
Module Program

    Public Const SetupListFile As String = "setup.lst"
    Public Const SetuuListFile As String = "setuu.lst"
    Public Const SetuuExeName As String = "setuu.exe"

    '==================================================================================
    '   メイン処理 [メイン処理]
    '==================================================================================
    Public Sub Main()
        Dim n1Err As Integer
        Dim q1Err As String = ""

        '○一時フォルダ   ：「C:\ProgramWaTmp\」の内容を、起動のたびに削除！！
        FileHelper.a_DelTmp("C:\ProgramWaTmp\")

        Application.EnableVisualStyles()

        ' 【メイン】処理を実行
        '-------------------------------------------------------------------------
        '○setup.lstファイルの読込み
        If Not SetupFileStore.LoadSetupInfo(n1Err, q1Err) Then
            ' A missing setup.lst also lands here without setting the error outputs, so the
            ' message then shows 0 and empty text from the initial values of n1Err and q1Err.
            FileHelper.q0Msg = "ファイルエラーがありました。" + vbCrLf _
                     & vbCrLf _
                     & "エラー内容(" & n1Err.ToString & ")： " & q1Err + vbCrLf _
                     & vbCrLf _
                     & "お手数をおかけいたしますが、一度終了し、問題を解決してください。"
            FileHelper.q0Ttl = "■ ファイルエラー ■"
            FileHelper.n0Dmy = MessageDialog.n_MsgBox(4, FileHelper.q0Msg, FileHelper.q0Ttl, 30, True)

        Else
            Dim i_Sup1 As New SetupForm
            With i_Sup1
                .Cursor = Cursors.WaitCursor
                .ShowDialog()
                ' ShowDialog does not dispose the form when it closes, so it is disposed here.
                .Dispose()
            End With

        End If

        '　ダイアログオブジェクトが作成したオブジェクト以外の場合、
        'スレッドが無限実行状態にる。対策は、Exit()で対応する。
        'アプリケーションの終了（画面を消して終了）
        Application.Exit()
        End

    End Sub

End Module
