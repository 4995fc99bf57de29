''' <summary>
''' The installer's shared helpers: the message state, files and folders, the registry, forms and
''' text.
''' </summary>
Module FileHelper

    ' The shared message and title, and results that the callers ignore.
    Public q0Msg As String = ""
    Public q0Ttl As String = ""
    Public n0Dmy As Integer
    Public b0Dmy As Boolean

    ''' <summary>
    ''' The message dialog's settings, written by n_MsgBox and read by MessageForm, and its result,
    ''' written by the buttons.
    ''' </summary>
    Public Structure MsbStr
        Dim nKnd As Integer
        Dim qMsg As String
        Dim qTtl As String
        Dim nTme As Integer
        Dim bFocYes As Boolean
        Dim nRet As Integer
    End Structure
    Public o0MsbT As FileHelper.MsbStr

    '==================================================================================
    '   ファイル/フォルダー
    '==================================================================================

    ''' <summary>
    ''' Deletes the files and sub-folders in qFol; nothing when qFol does not exist.
    ''' </summary>
    Public Sub a_DelTmp(ByVal qFol As String)
        If Not IO.Directory.Exists(qFol) Then Exit Sub
        For Each q As String In IO.Directory.GetDirectories(qFol)
            IO.Directory.Delete(q, True)
        Next
        For Each q As String In IO.Directory.GetFiles(qFol)
            IO.File.Delete(q)
        Next
    End Sub

    ''' <summary>
    ''' The program's folder, with a trailing \ when bYen is True.
    ''' </summary>
    Public Function q_AppPth(ByVal bYen As Boolean) As String
        Dim q As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
        If bYen Then q = q_AddYen(q)
        Return q
    End Function

    Public Function q_AddYen(ByVal qFol As String) As String
        Return qFol.TrimEnd("\"c) & "\"
    End Function

    ''' <summary>
    ''' bExs receives whether the file exists. File.Exists does not throw, so the check never fails:
    ''' it returns True and leaves the error as it is.
    ''' </summary>
    Public Function b_Dir1(ByVal qFil As String, ByRef bExs As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        bExs = IO.File.Exists(qFil)
        Return True
    End Function

    Public Function b_FolMak(ByVal qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Try
            IO.Directory.CreateDirectory(qFol)
        Catch ex As Exception
            Return b_ErrGet(nRetErr, qRetErr)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies the files of qFolFrm that match qWil into qFolTo; sub-folders are not copied.
    ''' </summary>
    Public Function b_FilCpyWil(ByVal bOvr As Boolean, ByVal qFolFrm As String, ByVal qWil As String, ByVal qFolTo As String,
                                ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Try
            For Each q As String In IO.Directory.GetFiles(qFolFrm, qWil)
                IO.File.Copy(q, q_AddYen(qFolTo) & IO.Path.GetFileName(q), bOvr)
            Next
        Catch ex As Exception
            Return b_ErrGet(nRetErr, qRetErr)
        End Try
        Return True
    End Function

    ' Inside a Catch: fills the error's number and text from Err, and returns False.
    Private Function b_ErrGet(ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        With Err()
            nRetErr = .Number
            qRetErr = .Description
        End With
        Return False
    End Function

    '==================================================================================
    '   レジストリ
    '==================================================================================

    ''' <summary>
    ''' Mode 1 reads the value kept in the user's registry for the application, section and key into
    ''' qVal (empty when none is kept) and its length into nLen; mode 2 stores qVal. qPar is not used.
    ''' </summary>
    Public Function b_Reg(ByVal nMod As Integer, ByVal qApp As String, ByVal qSec As String, ByVal qKey As String,
                          ByRef qVal As String, ByRef nLen As Integer, ByRef qPar As String) As Boolean
        Try
            Select Case nMod
                Case 1
                    qVal = GetSetting(qApp, qSec, qKey, "")
                    nLen = qVal.Length
                Case 2
                    SaveSetting(qApp, qSec, qKey, qVal)
            End Select
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Sub a_Sleep(ByVal dSec As Double)
        Threading.Thread.Sleep(CInt(dSec * 1000))
    End Sub

    '==================================================================================
    '   フォーム/テキスト
    '==================================================================================

    ''' <summary>
    ''' Keeps the form out of sight (bHid True) while it is set up, or shows it again.
    ''' </summary>
    Public Sub a_FrmHid(ByVal frm As Form, ByVal bHid As Boolean)
        frm.Opacity = If(bHid, 0, 1)
    End Sub

    ''' <summary>
    ''' Centres the form on its screen, then hides or shows it as a_FrmHid does.
    ''' </summary>
    Public Sub a_FrmCtr(ByVal frm As Form, ByVal bHid As Boolean)
        Dim r As Rectangle = Screen.FromControl(frm).WorkingArea
        frm.Location = New Point(r.Left + (r.Width - frm.Width) \ 2, r.Top + (r.Height - frm.Height) \ 2)
        a_FrmHid(frm, bHid)
    End Sub

    Public Sub a_TxtRev(ByVal txt As TextBox)
        txt.SelectAll()
    End Sub

    ''' <summary>
    ''' Selects the last folder name of the path in the text box.
    ''' </summary>
    Public Sub a_TxtF02(ByVal txt As TextBox, ByVal e As KeyEventArgs)
        Dim q As String = txt.Text.TrimEnd("\"c, "/"c)
        Dim n As Integer = q.LastIndexOfAny({"\"c, "/"c}) + 1
        txt.Select(n, q.Length - n)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Splits the text into its lines, in qRow(1) to qRow(nCnt).
    ''' </summary>
    Public Sub a_ClpAryRow(ByVal qTxt As String, ByRef nCnt As Integer, ByRef qRow() As String)
        Dim q() As String = Split(qTxt, vbCrLf)
        nCnt = q.Length
        ReDim qRow(nCnt)
        Array.Copy(q, 0, qRow, 1, nCnt)
    End Sub

    ''' <summary>
    ''' The length in bytes in Shift_JIS: a full-width character counts 2.
    ''' </summary>
    Public Function n_LenB(ByVal qTxt As String) As Integer
        Return Text.Encoding.GetEncoding("shift_jis").GetByteCount(qTxt)
    End Function

    ''' <summary>
    ''' The characters from position nFrm to position nTo, 1-based. nKnd is 0 at every caller.
    ''' </summary>
    Public Function q_StrMid(ByVal qTxt As String, ByVal nFrm As Integer, ByVal nTo As Integer, ByVal nKnd As Integer) As String
        Return Mid(qTxt, nFrm, nTo - nFrm + 1)
    End Function

End Module
