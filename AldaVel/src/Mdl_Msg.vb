' Shows Windows Forms message boxes whose caption defaults to the assembly title, and pads short
' prompts with ideographic spaces. NSDMsgBox takes the caption from its Title argument. When Title
' is Nothing, it uses GetMyAppTitle instead, which reads AssemblyTitleAttribute by reflection on
' every call. Before showing the box, it splits the prompt into lines. Only if every line is
' shorter than the caption does it lengthen the last line, so the caption and the longest text
' line come out about the same number of characters.
Option Explicit On

Imports System.Windows.Forms

Module Mdl_Msg
    ''' <summary>
    ''' Returns the executing assembly's title attribute. Any error, such as a missing attribute
    ''' leaving Titleatr as Nothing, jumps to L1 and resumes at L0, so the function returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Function GetMyAppTitle() As String
        On Error GoTo L1
        Dim Titleatr As System.Reflection.AssemblyTitleAttribute
        Titleatr = CType(System.Reflection.AssemblyTitleAttribute.GetCustomAttribute( _
            System.Reflection.Assembly.GetExecutingAssembly(), GetType(System.Reflection.AssemblyTitleAttribute)), _
            System.Reflection.AssemblyTitleAttribute)
        GetMyAppTitle = Titleatr.Title
L0:
        Exit Function
L1:
        Resume L0
    End Function

    ''' <summary>
    ''' Returns the DialogResult from MessageBox.Show. When W_Owner is given, the overload that
    ''' takes an owner window is used.
    ''' </summary>
    Public Function NSDMsgBox(ByVal Prompt As Object, Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK, Optional ByVal Title As Object = Nothing, Optional ByVal IconNo As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.None, Optional ByVal DefaultButton As System.Windows.Forms.MessageBoxDefaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1, Optional ByVal W_Owner As System.Windows.Forms.IWin32Window = Nothing) As System.Windows.Forms.DialogResult
        If Title = Nothing Then
            Dim Message As String = CStr(Prompt)
            Dim MessageWk As String = CStr(Prompt)
            ' CRLF is turned into LF before lone CR, so a CRLF pair gives one break, not two.
            ' Split always returns at least one element, so Lines(Lines.Length - 1) is valid even
            ' for an empty prompt.
            MessageWk = MessageWk.Replace(vbCrLf, vbLf)
            MessageWk = MessageWk.Replace(vbCr, vbLf)
            Dim Lines As String() = MessageWk.Split(New Char() {vbLf})
            Dim LinesFlag As Boolean = False
            For Each Line As String In Lines
                If Line.Length >= GetMyAppTitle.Length Then
                    LinesFlag = True
                    Exit For
                End If
            Next
            If LinesFlag = False Then
                ' Padding counts characters, not pixels. With a 10-character title and a last line
                ' of 4 characters, CharsSpace is 6, or 1 when an icon is shown, and that many
                ' ideographic spaces are appended.
                Dim CharsSpace As Int32 = GetMyAppTitle.Length - Lines(Lines.Length - 1).Length
                If IconNo <> MessageBoxIcon.None Then
                    CharsSpace -= 5
                End If
                If CharsSpace > 0 Then
                    For Loopj As Int32 = 0 To CharsSpace - 1 Step 1
                        Message += "　"
                    Next
                End If
            End If
            If W_Owner Is Nothing Then
                NSDMsgBox = MessageBox.Show(Message, GetMyAppTitle, Buttons, IconNo, DefaultButton)
            Else
                NSDMsgBox = MessageBox.Show(W_Owner, Message, GetMyAppTitle, Buttons, IconNo, DefaultButton)
            End If
        Else
            ' Same padding as the branch above, but measured against the caller's Title instead of
            ' the assembly title.
            Dim Message As String = CStr(Prompt)
            Dim MessageWk As String = CStr(Prompt)
            MessageWk = MessageWk.Replace(vbCrLf, vbLf)
            MessageWk = MessageWk.Replace(vbCr, vbLf)
            Dim Lines As String() = MessageWk.Split(New Char() {vbLf})
            Dim LinesFlag As Boolean = False
            For Each Line As String In Lines
                If Line.Length >= Title.Length Then
                    LinesFlag = True
                    Exit For
                End If
            Next
            If LinesFlag = False Then
                Dim CharsSpace As Int32 = CStr(Title).Length - Lines(Lines.Length - 1).Length
                If IconNo <> MessageBoxIcon.None Then
                    CharsSpace -= 5
                End If
                If CharsSpace > 0 Then
                    For Loopj As Int32 = 0 To CharsSpace - 1 Step 1
                        Message += "　"
                    Next
                End If
            End If
            If W_Owner Is Nothing Then
                NSDMsgBox = MessageBox.Show(Message, CStr(Title), Buttons, IconNo, DefaultButton)
            Else
                NSDMsgBox = MessageBox.Show(W_Owner, Message, CStr(Title), Buttons, IconNo, DefaultButton)
            End If
        End If
    End Function
End Module
