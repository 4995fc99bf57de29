''' <summary>
''' The message dialog and the functions built on it, answered by their own buttons.
''' </summary>
Public Class MessageDialogTests

    ''' <summary>
    ''' Press queues one step that clicks the button btn picks on the next MessageForm, then runs
    ''' ask on this thread. The ShowDialog inside ask runs the modal loop in which the driver's
    ''' timer ticks, so the click happens during the call and ask returns the mapped result. Left
    ''' must then be 0, which shows the dialog was really shown and answered, not skipped or timed
    ''' out.
    ''' </summary>
    Private Shared Function Press(Of T)(btn As Func(Of MessageForm, Button), ask As Func(Of T)) As T
        Using drv As DialogDriver = New DialogDriver().On(Of MessageForm)(Sub(m) btn(m).PerformClick())
            Dim ret As T = ask()
            Assert.Equal(0, drv.Left)
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Yes, No and Cancel name the dialog's buttons so that the tests can hand them to Press as
    ''' method groups.
    ''' </summary>
    Private Shared Function Yes(m As MessageForm) As Button
        Return m.BtnYes1
    End Function
    Private Shared Function No(m As MessageForm) As Button
        Return m.BtnNon1
    End Function
    Private Shared Function Cancel(m As MessageForm) As Button
        Return m.BtnCan1
    End Function

    <Fact>
    Public Sub MsgBoxReturnsTheButtonPressedAndZeroWhenItsTimerClosesIt()
        ' Kind -2 shows Yes/No/Cancel, so the three presses should give 1, 2 and 3, and OK on the
        ' kind-1 information dialog also gives 1.
        Assert.Equal(1, Press(AddressOf Yes, Function() MessageDialog.n_MsgBox(-2, "m", "t")))
        Assert.Equal(2, Press(AddressOf No, Function() MessageDialog.n_MsgBox(-2, "m", "t")))
        Assert.Equal(3, Press(AddressOf Cancel, Function() MessageDialog.n_MsgBox(-2, "m", "t")))
        Assert.Equal(1, Press(Function(m) m.OkButton, Function() MessageDialog.n_MsgBox(1, "m", "t")))
        ' No driver runs here, so nothing clicks: the one-second countdown (nTme 1) closes the
        ' dialog and nRet stays 0. The range of 0.9 to 10 seconds checks that the timer ended it,
        ' while leaving room for a slow machine.
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Assert.Equal(0, MessageDialog.n_MsgBox(1, "m", "t", 1))
        Assert.InRange(sw.Elapsed.TotalSeconds, 0.9, 10)
    End Sub

    <Fact>
    Public Sub ConfirmationsMapTheButtonsAndAskNothingWhenNothingChanged()
        ' b_ErrRetry and b_UnloadCnf(True) are True only for Yes, and n_UnloadCnf maps Yes to -1,
        ' No to -2 and Cancel to 0.
        Assert.True(Press(AddressOf Yes, Function() MessageDialog.b_ErrRetry(5, "d", "e")))
        Assert.False(Press(AddressOf No, Function() MessageDialog.b_ErrRetry(5, "d", "e")))
        Assert.True(Press(AddressOf Yes, Function() MessageDialog.b_UnloadCnf(True)))
        Assert.False(Press(AddressOf No, Function() MessageDialog.b_UnloadCnf(True)))
        Assert.Equal(-1, Press(AddressOf Yes, Function() MessageDialog.n_UnloadCnf(True)))
        Assert.Equal(-2, Press(AddressOf No, Function() MessageDialog.n_UnloadCnf(True)))
        Assert.Equal(0, Press(AddressOf Cancel, Function() MessageDialog.n_UnloadCnf(True)))
        ' With bChg False neither function opens a dialog, so the queued No step is never taken
        ' and Left stays 1.
        Using drv As DialogDriver = New DialogDriver().On(Of MessageForm)(Sub(m) m.BtnNon1.PerformClick())
            Assert.True(MessageDialog.b_UnloadCnf(False))
            Assert.Equal(-2, MessageDialog.n_UnloadCnf(False))
            Assert.Equal(1, drv.Left)
        End Using
    End Sub

    <Fact>
    Public Sub UrlExeStartsNothingWhenThePromptIsDeclined()
        Dim nErr As Integer
        Dim qErr As String = ""
        ' A random relative path that nothing can open, so Process.Start is expected to throw.
        Dim qUrl As String = "/nonexistent-" & Guid.NewGuid().ToString("N")
        ' Declining skips Process.Start, so the result is True and nErr keeps its 0. Yes reaches
        ' Process.Start, which throws, so the result is False and nErr is filled from Err.
        Assert.True(Press(AddressOf No, Function() MessageDialog.b_UrlExe(qUrl, "open?", nErr, qErr)))
        Assert.Equal(0, nErr)
        Assert.False(Press(AddressOf Yes, Function() MessageDialog.b_UrlExe(qUrl, "open?", nErr, qErr)))
        Assert.NotEqual(0, nErr)
    End Sub

    <Fact>
    Public Sub DialogSizeFollowsTheLongestLineAndTheLineCount()
        Dim nWid, nHei As Integer
        ' The step reads the size only after the form's Shown handler has run, because the driver
        ' waits for the cursor to return to the default. It then closes the form with OK.
        Dim size As Action(Of MessageForm) = Sub(m)
                                                  nWid = m.Width
                                                  nHei = m.Height
                                                  m.OkButton.PerformClick()
                                              End Sub
        Using New DialogDriver().On(size)
            ' The test expects three lines, one of them 100 full-width characters long, to give
            ' 650 by 250, and two short lines to give 450 by 200.
            MessageDialog.n_MsgBox(1, "a" & vbCrLf & New String("あ"c, 100) & vbCrLf & "c", "t")
        End Using
        Assert.Equal({650, 250}, {nWid, nHei})
        Using New DialogDriver().On(size)
            MessageDialog.n_MsgBox(1, "a" & vbCrLf & "b", "t")
        End Using
        Assert.Equal({450, 200}, {nWid, nHei})
        Using New DialogDriver().On(Of MessageForm)(Sub(m)
                                                        nWid = m.Width
                                                        m.BtnCan1.PerformClick()
                                                    End Sub)
            ' A one-line Yes/No/Cancel dialog is still expected to be 650 wide.
            MessageDialog.n_MsgBox(-2, "a", "t")
        End Using
        Assert.Equal(650, nWid)
    End Sub

End Class
