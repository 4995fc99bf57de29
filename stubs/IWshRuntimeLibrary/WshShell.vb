' A stand-in for Windows Script Host's shortcut objects (IWshRuntimeLibrary), which are COM and not
' on this machine. It holds only the members the installer calls, and Save writes the shortcut
' file as plain text, one "name=value" line for each value set.

Public Interface IWshShortcut
    Property TargetPath As String
    Property WindowStyle As Integer
    Property Arguments As String
    Property WorkingDirectory As String
    Property Hotkey As String
    Property Description As String
    Sub Save()
End Interface

Public Class WshShell
    Public Function CreateShortcut(ByVal qPth As String) As Object
        Return New WshShortcut(qPth)
    End Function
End Class

Public Class WshShortcut
    Implements IWshShortcut

    Private ReadOnly qFil As String

    Public Sub New(ByVal qPth As String)
        qFil = qPth
    End Sub

    Public Property TargetPath As String = "" Implements IWshShortcut.TargetPath
    Public Property WindowStyle As Integer = 1 Implements IWshShortcut.WindowStyle
    Public Property Arguments As String = "" Implements IWshShortcut.Arguments
    Public Property WorkingDirectory As String = "" Implements IWshShortcut.WorkingDirectory
    Public Property Hotkey As String = "" Implements IWshShortcut.Hotkey
    Public Property Description As String = "" Implements IWshShortcut.Description

    Public Sub Save() Implements IWshShortcut.Save
        IO.File.WriteAllLines(qFil, {"[Shortcut]", "TargetPath=" & TargetPath, "WindowStyle=" & WindowStyle,
                                     "Arguments=" & Arguments, "WorkingDirectory=" & WorkingDirectory,
                                     "Hotkey=" & Hotkey, "Description=" & Description})
    End Sub
End Class
