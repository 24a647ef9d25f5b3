' Shows message boxes whose caption is either a given title or the executing assembly's title.
' CYRIBEXMsgBox splits the prompt into lines. When every line is shorter than the caption, it
' appends full-width spaces to the prompt so the last line grows toward the caption's length.
' GetMyAppTitle supplies the caption when none is passed and is also the length compared against.
Option Explicit On 

Imports System.Windows.Forms
Imports System.Reflection


Module Mdl_Msg

    ''------------------------------------------------------------------------------------------
    ''   戻り値：     タイトル文字列
    ''------------------------------------------------------------------------------------------
    Function GetMyAppTitle() As String
        ' Any error jumps to ErrorHandle, including an assembly with no AssemblyTitleAttribute,
        ' where objAssemPro is Nothing. The function then returns Nothing.
        On Error GoTo ErrorHandle
        Dim objAssemPro As AssemblyTitleAttribute = Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly, GetType(AssemblyTitleAttribute))
        ''アセンブリ属性「AssemblyTitleAttribute」を取得、その値の中から「Title」の値を設定
        GetMyAppTitle = objAssemPro.Title

ExitHandle:
        Exit Function

ErrorHandle:
        ' Resumes at ExitHandle, which clears the error and leaves the function with the value it
        ' had, Nothing if Title was never read.
        Resume ExitHandle

    End Function

    ''------------------------------------------------------------------------------------------
    ''   処理概要：   メッセージボックス表示処理
    ''   引数値：     Prompt          操作メッセージ
    ''               Buttons         表示するボタン
    ''               Title           Titleバー表示
    ''                   Nothing     实行中のAppのTitleを表示( = Titleなし)
    ''                   指定文字列  指定文字列をTitle バーに表示　
    ''               IconNo          アイコン種別
    ''               DefaultButton   デフォルト選択ボタン
    ''               W_onwer         親ウィンドウ
    ''   戻り値：     選択されたボタンによって異なるValue値
    ''------------------------------------------------------------------------------------------
    Function CYRIBEXMsgBox(ByVal Prompt As Object, _
                      Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
                      Optional ByVal Title As Object = Nothing, _
                      Optional ByVal IconNo As MessageBoxIcon = MessageBoxIcon.None, _
                      Optional ByVal DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, _
                      Optional ByVal W_onwer As System.Windows.Forms.IWin32Window = Nothing) As DialogResult

        ' When no title is given, the executing assembly's title is both the caption and the
        ' length to pad against.
        If Title = Nothing Then
            ' Kept as passed; any padding is appended to this original text, not to the split
            ' lines.
            Dim StrVal_MsgPromptValue As String = CType(Prompt, String)

            Dim StrVal_PromptReplaceValue As String = CType(Prompt, String)
            ''Titleが無い場合メッセージ表示バックスペース処理
            ''改行を"\n"に置き換える
            StrVal_PromptReplaceValue = StrVal_PromptReplaceValue.Replace(vbCrLf, vbLf)
            ' CRLF is replaced first so it becomes a single LF. Replacing lone CR afterwards
            ' catches the remaining breaks without doubling any.
            StrVal_PromptReplaceValue = StrVal_PromptReplaceValue.Replace(vbCr, vbLf)

            ''置き換えたあと配列へ
            Dim StrVal_MsgList() As String = StrVal_PromptReplaceValue.Split(vbLf)

            ' Set True as soon as one line is at least as long as the caption; no padding is added
            ' in that case.
            Dim Bln_SameMsg As Boolean = False
            Dim StrVal_EachValue As String
            For Each StrVal_EachValue In StrVal_MsgList
                ''一つでも同じ長さか長いものがあればフラグをTrue
                If StrVal_EachValue.Length >= GetMyAppTitle.Length Then
                    Bln_SameMsg = True
                    Exit For
                End If
            Next

            ' The pad count is the caption length minus the last line's length, because the spaces
            ' go after the last line. For example, a 20-character caption, an 8-character last
            ' line and an icon give 20 - 8 - 5 = 7 spaces; without an icon the count is 12.
            If Bln_SameMsg = False Then
                ''一つでもTitleより長いものがない場合
                Dim IntVal_CntMax As Integer = GetMyAppTitle.Length - StrVal_MsgList(StrVal_MsgList.Length - 1).Length

                If IconNo <> MessageBoxIcon.None Then
                    ''アイコンがある場合スペース数は調整する(アイコンと同じスペース処理だと5つスペースが必要)
                    IntVal_CntMax -= 5
                End If

                ''スペース不足の場合Titleとメッセージの長さが同じになるようBackSpace追加
                If IntVal_CntMax > 0 Then
                    Dim IntVal_Cnt As Integer
                    For IntVal_Cnt = 0 To IntVal_CntMax - 1
                        ' Each added character is a full-width space, U+3000.
                        StrVal_MsgPromptValue += "　"
                    Next
                End If
            End If

            ' The MessageBox.Show overload with an owner window is used only when one was passed.
            If W_onwer Is Nothing Then
                CYRIBEXMsgBox = MessageBox.Show(StrVal_MsgPromptValue, _
                                                GetMyAppTitle, Buttons, _
                                                IconNo, DefaultButton)
            Else
                CYRIBEXMsgBox = MessageBox.Show(W_onwer, StrVal_MsgPromptValue, _
                                                GetMyAppTitle, Buttons, _
                                                IconNo, DefaultButton)
            End If

        Else
            ' Same steps as above, but the caller's Title is both the caption and the length to
            ' pad against.
            Dim StrVal_MsgPromptValue As String = CType(Prompt, String)

            Dim StrVal_PromptReplaceValue As String = CType(Prompt, String)
            ''Titleが指定されている場合メッセージ表示バックスペース処理
            ''改行を"\n"に置き換える
            StrVal_PromptReplaceValue = StrVal_PromptReplaceValue.Replace(vbCrLf, vbLf)
            StrVal_PromptReplaceValue = StrVal_PromptReplaceValue.Replace(vbCr, vbLf)

            ''置き換えたあと配列へ
            Dim StrVal_MsgList() As String = StrVal_PromptReplaceValue.Split(vbLf)

            Dim Bln_SameMsg As Boolean = False
            Dim StrVal_EachValue As String
            For Each StrVal_EachValue In StrVal_MsgList
                ''一つでも同じ長さか長いものがあればフラグをTrue
                If StrVal_EachValue.Length >= Title.Length Then
                    Bln_SameMsg = True
                    Exit For
                End If
            Next
            ''一つでもTitleより長いものがない場合
            If Bln_SameMsg = False Then
                ' Title is an Object here, so it is converted to String before its length is
                ' taken. The count is computed the same way as in the other branch.
                Dim IntVal_CntMax As Integer = CType(Title, String).Length - StrVal_MsgList(StrVal_MsgList.Length - 1).Length

                If IconNo <> MessageBoxIcon.None Then
                    ''アイコンがある場合スペース数は調整する(アイコンと同じスペース処理だと5つスペースが必要)
                    IntVal_CntMax -= 5
                End If

                ''スペース不足の場合Titleとメッセージの長さが同じになるようBackSpace追加
                If IntVal_CntMax > 0 Then
                    Dim IntVal_Cnt As Integer
                    For IntVal_Cnt = 0 To IntVal_CntMax - 1
                        StrVal_MsgPromptValue += "　"
                    Next
                End If

            End If

            If W_onwer Is Nothing Then
                CYRIBEXMsgBox = MessageBox.Show(StrVal_MsgPromptValue, _
                                                CType(Title, String), Buttons, _
                                                IconNo, DefaultButton)
            Else
                CYRIBEXMsgBox = MessageBox.Show(W_onwer, StrVal_MsgPromptValue, _
                                                CType(Title, String), Buttons, _
                                                IconNo, DefaultButton)
            End If

        End If

    End Function

End Module
