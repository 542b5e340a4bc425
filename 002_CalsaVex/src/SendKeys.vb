''' <summary>
''' Simulates key presses through the Windows CE keybd_event call in coredll.dll. SendInput turns
''' the first character of a string into a press and release pair, adding Shift for uppercase
''' letters. SendBackspace sends one Backspace. Characters outside the handled ranges send nothing,
''' and every event uses scan code &amp;H45.
''' </summary>
Public Class SendKeys
    Private Declare Sub keybd_event Lib "coredll.dll" Alias "keybd_event" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    ''' <summary>
    ''' ORed into dwFlags: 1 marks an extended key and 2 marks a key release.
    ''' </summary>
    Private Const KEYEVENTF_EXTENDEDKEY = &H1
    Private Const KEYEVENTF_KEYUP = &H2

    Public Shared Sub SendInput(ByVal input As String)
        If input.Length > 0 Then
            ' Only the first character is sent. Its character code is matched against Keys values
            ' because digit and uppercase letter key codes equal their character codes.
            Dim AscKey As Integer = Asc(input.Chars(0))
            Select Case AscKey
                Case Keys.Space
                    keybd_event(Keys.Space, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
                    keybd_event(Keys.Space, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
                ' Keys.Delete is 46, which is the code of ".", so a full stop is sent as the
                ' numeric keypad decimal key.
                Case Keys.Delete
                    keybd_event(Keys.Decimal, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
                    keybd_event(Keys.Decimal, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
                ' Keys.D0 is 48, so 48 to 59 covers "0" to "9" plus ":" and ";".
                Case Keys.D0 To 59
                    keybd_event(AscKey, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
                    keybd_event(AscKey, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
                Case Keys.A To Keys.Z
                    ' Uppercase 65 to 90 is sent between Shift down and Shift up.
                    keybd_event(Keys.ShiftKey, &H45, 0, 0)
                    keybd_event(AscKey, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
                    keybd_event(AscKey, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
                    keybd_event(Keys.ShiftKey, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
                Case 97 To 122
                    ' Lowercase letters subtract 32 to get the key code, so "b" (98) sends 66,
                    ' which is Keys.B, without Shift.
                    keybd_event(AscKey - 32, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
                    keybd_event(AscKey - 32, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
            End Select
        End If
    End Sub

    Public Shared Sub SendBackspace()
        keybd_event(Keys.Back, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
        keybd_event(Keys.Back, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
    End Sub
End Class
