''' <summary>
''' Reads setup.lst from the application folder into the shared CurrentSetup and writes setuu.lst
''' into that setup's copy folder. Each function returns True only once its file work finishes, and
''' a caught exception's number and description come back through the two ByRef arguments.
''' SaveSetuuList takes its path and content from CurrentSetup, so LoadSetupInfo must succeed first.
''' </summary>
Module SetupFileStore

    '==================================================================================
    '   ファイル読込　[セットアップステップファイル]
    '==================================================================================
    '*
    '*  < 機能説明 >
    '*　　　セットアップファイル"setup.lst"の読込み処理
    '*
    '*  < 戻り値 >
    '*　　　 Sub() -> Boolen
    '*
    '==================================================================================
    Public Function LoadSetupInfo(ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean  'True:処理続行
        ' Starts False, so nothing is read unless FileHelper.b_Dir1 reports the file present; the
        ' early exits below return the default False.
        Dim b_Exs As Boolean = False

        '' ○オープンするファイル(setup.lst)をフルパスで
        Dim qFilSup As String = ""

        qFilSup = FileHelper.q_AppPth(True) & SetupListFile

        If Not FileHelper.b_Dir1(qFilSup, b_Exs, 0, "") Then
            'エラー処理省略
            Exit Function
        End If
        If Not b_Exs Then Exit Function  'ファイルがなけれＥＸＩＴする

        '■ファイルが存在する場合(読込み処理)
        '○セットアップ処理条件情報ファイル[setup.lst]の内容を読込む
        Try
            ' Reads 15 lines in Shift JIS, one per SupStr field in declaration order, so inserting
            ' or reordering lines in setup.lst shifts every later field. A file with fewer lines
            ' leaves the remaining fields Nothing, and the Length call below then throws into the
            ' Catch.
            Using reader As New IO.StreamReader(qFilSup, Text.Encoding.GetEncoding("sjis"))
                With reader
                    CurrentSetup.Kind = .ReadLine()
                    CurrentSetup.qAppId = .ReadLine()
                    CurrentSetup.qAppNme = .ReadLine()
                    CurrentSetup.qFolOrg = .ReadLine()
                    CurrentSetup.CopyFolder = .ReadLine()
                    CurrentSetup.ExeFile = .ReadLine()
                    CurrentSetup.qFolSub1 = .ReadLine()
                    CurrentSetup.qFolSub2 = .ReadLine()
                    CurrentSetup.qFolSub3 = .ReadLine()
                    CurrentSetup.qFolSub4 = .ReadLine()
                    CurrentSetup.qFolSub5 = .ReadLine()
                    CurrentSetup.qFolSub6 = .ReadLine()
                    CurrentSetup.qFolSub7 = .ReadLine()
                    CurrentSetup.qFolSub8 = .ReadLine()
                    CurrentSetup.qFolSub9 = .ReadLine()
                End With
            End Using
            '読み字を消すＴｒｉｍまではしない。（集計時に不具合になる）
            '末尾を半角で' # ' xｘxｘx #'と設定されている場合Ｍｉｄ関数で、先頭' # 'と末尾の' #'を落としているので
            With CurrentSetup
                ' Each field gets the same q_StrMid call, start 3 and length Length - 2, to remove
                ' the marker around its value.
                .Kind = FileHelper.q_StrMid(.Kind, 3, .Kind.Length - 2, 0)
                .qAppId = FileHelper.q_StrMid(.qAppId, 3, .qAppId.Length - 2, 0)
                .qAppNme = FileHelper.q_StrMid(.qAppNme, 3, .qAppNme.Length - 2, 0)
                .qFolOrg = FileHelper.q_StrMid(.qFolOrg, 3, .qFolOrg.Length - 2, 0)
                .CopyFolder = FileHelper.q_StrMid(.CopyFolder, 3, .CopyFolder.Length - 2, 0)
                .ExeFile = FileHelper.q_StrMid(.ExeFile, 3, .ExeFile.Length - 2, 0)
                .qFolSub1 = FileHelper.q_StrMid(.qFolSub1, 3, .qFolSub1.Length - 2, 0)
                .qFolSub2 = FileHelper.q_StrMid(.qFolSub2, 3, .qFolSub2.Length - 2, 0)
                .qFolSub3 = FileHelper.q_StrMid(.qFolSub3, 3, .qFolSub3.Length - 2, 0)
                .qFolSub4 = FileHelper.q_StrMid(.qFolSub4, 3, .qFolSub4.Length - 2, 0)
                .qFolSub5 = FileHelper.q_StrMid(.qFolSub5, 3, .qFolSub5.Length - 2, 0)
                .qFolSub6 = FileHelper.q_StrMid(.qFolSub6, 3, .qFolSub6.Length - 2, 0)
                .qFolSub7 = FileHelper.q_StrMid(.qFolSub7, 3, .qFolSub7.Length - 2, 0)
                .qFolSub8 = FileHelper.q_StrMid(.qFolSub8, 3, .qFolSub8.Length - 2, 0)
                .qFolSub9 = FileHelper.q_StrMid(.qFolSub9, 3, .qFolSub9.Length - 2, 0)
            End With
        Catch ex As Exception
            ' Inside a Catch, Visual Basic loads the caught exception into Err, so the caller gets
            ' its number and message. Fields assigned before the failure stay in CurrentSetup,
            ' which may then hold a mix of new and old values.
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            Exit Function
        End Try

        ' Reached only when the file existed and all 15 fields were read and cut without an
        ' exception.
        LoadSetupInfo = True
    End Function

    '==================================================================================
    '   ファイル書込　[アンインストールステップファイル]
    '==================================================================================
    '*
    '*  < 機能説明 >
    '*　　　アンインストールセットアップファイル"setuu.lst"の書込み処理
    '*
    '*  < 戻り値 >
    '*　　　 Sub() -> Boolen
    '*
    '==================================================================================
    Public Structure SupStr
        ''' <summary>
        ''' Field order here is the line order of setup.lst as read by LoadSetupInfo.
        ''' </summary>
        Dim Kind As String
        Dim qAppId As String
        Dim qAppNme As String
        Dim qFolOrg As String
        Dim CopyFolder As String                     'コピーフォルダー名
        Dim ExeFile As String
        Dim qFolSub1 As String
        Dim qFolSub2 As String
        Dim qFolSub3 As String
        Dim qFolSub4 As String
        Dim qFolSub5 As String
        Dim qFolSub6 As String
        Dim qFolSub7 As String
        Dim qFolSub8 As String
        Dim qFolSub9 As String
    End Structure
    '
    '＊＊＊この構造体は、配列にならないと思われる。
    '
    Public Structure SuuStr
        ''' <summary>
        ''' Kind is not written out: SaveSetuuList puts a fixed "-" on the first line instead.
        ''' </summary>
        Dim Kind As String
        Dim qAppId As String
        Dim qAppNme As String
        Dim qAppFol As String
    End Structure
    '
    Public CurrentSetup As SetupFileStore.SupStr
    Public CurrentSetuu As SetupFileStore.SuuStr
    '
    Public Function SaveSetuuList(ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean  'True:処理続行
        '' ○オープンするファイル(setuu.lst)をフルパスで
        Dim qFilSuu As String = ""

        ' setuu.lst is placed in the copy folder taken from setup.lst rather than the application
        ' folder, after q_AddYen is applied to that folder name.
        qFilSuu = FileHelper.q_AddYen(CurrentSetup.CopyFolder) & SetuuListFile

        '○オブジェクトの設定
        With CurrentSetuu
            .qAppId = CurrentSetup.qAppId                         'アプリケーション名Ｂ
            .qAppNme = CurrentSetup.qAppNme                       'アプリケーション名称
            .qAppFol = CurrentSetup.CopyFolder                    'アプリケーションフォルダー名
        End With

        'アンインストールセットアップファイル[setuu.lst]の内容を書き込む
        Try
            ' False overwrites any existing setuu.lst; "shift_jis" names the same encoding as the
            ' "sjis" that LoadSetupInfo reads with.
            Dim writer As New IO.StreamWriter(qFilSuu, False, Text.Encoding.GetEncoding("shift_jis"))
            With writer
                .WriteLine("-")
                .WriteLine(CurrentSetuu.qAppId)
                .WriteLine(CurrentSetuu.qAppNme)
                .WriteLine(CurrentSetuu.qAppFol)
                .Close()
                .Dispose()
            End With
        Catch ex As Exception
            ' Same mapping as LoadSetupInfo: Err holds the caught exception, and the function
            ' returns False.
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            Exit Function
        End Try

        ' Returned only after all four lines were written and the writer closed.
        SaveSetuuList = True
    End Function
End Module
