''' <summary>
''' Shows a custom modal message dialog built on frmMsgBox in place of the standard MessageBox.
''' Every Show overload fills in defaults and ends in finalShow, either directly or through the
''' eight-argument overload. finalShow moves onto the thread of the first open form when called from
''' another thread. It then plays a system beep chosen by the icon, configures and shows the form
''' modally, and returns the result the form recorded. The Icon enum reuses the MessageBoxIcon
''' numbers and adds custom images from 1024 up, and wrapText breaks text into fixed-width lines.
''' </summary>
Public Class MsgBox
    ''' <summary>
    ''' The signature matches finalShow parameter for parameter, so finalShow can re-enter itself
    ''' through Control.Invoke with the same arguments.
    ''' </summary>
    Private Delegate Function ShowDelegate(ByVal text As String,
                                   ByVal caption As String,
                                   ByVal button As MessageBoxButtons,
                                   ByVal icon As PrireMex.MsgBox.Icon,
                                   ByVal defaultButton As MessageBoxDefaultButton,
                                   ByVal width As Integer,
                                   ByVal nomeTasti As String,
                                   ByVal secondsBeforeCloseMsgbox As Integer) As DialogResult
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="MessageBeep", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function MessageBeep(ByVal type As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' The short overloads pass eight arguments, which resolves to the overload with optional
    ''' parameters below. Their defaults are OK, Information, first button, width 0 (keep the form's
    ''' own width), no button names and 0 seconds.
    ''' </summary>
    Public Shared Function Show(ByVal text As String) As DialogResult
        Return Show(text, "", MessageBoxButtons.OK, Icon.Information, MessageBoxDefaultButton.Button1, 0, "", 0)
    End Function
    Public Shared Function Show(ByVal text As String, ByVal caption As String) As DialogResult
        Return Show(text, caption, MessageBoxButtons.OK, Icon.Information, MessageBoxDefaultButton.Button1, 0, "", 0)
    End Function
    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal button As MessageBoxButtons) As DialogResult
        Return Show(text, caption, button, Icon.Information, MessageBoxDefaultButton.Button1, 0, "", 0)
    End Function
    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal button As MessageBoxButtons, ByVal icon As Icon) As DialogResult
        Return Show(text, caption, button, icon, MessageBoxDefaultButton.Button1, 0, "", 0)
    End Function
    ''' <summary>
    ''' nomeTasti and secondsBeforeCloseMsgbox are only forwarded to frmMsgBox. Their effect is
    ''' decided by that form.
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal button As MessageBoxButtons, ByVal icon As Icon, Optional nomeTasti As String = "") As DialogResult
        Return Show(text, caption, button, icon, MessageBoxDefaultButton.Button1, 0, nomeTasti, 0)
    End Function
    Public Shared Function Show(ByVal Text As String, ByVal caption As String, ByVal button As MessageBoxButtons, ByVal icon As Icon, Optional nomeTasti As String = "", Optional secondsBeforeCloseMsgbox As Integer = 0) As DialogResult
        Return Show(Text, caption, button, icon, MessageBoxDefaultButton.Button1, 0, nomeTasti, secondsBeforeCloseMsgbox)
    End Function

    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal button As MessageBoxButtons, ByVal icon As Icon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Return finalShow(text, caption, button, icon, defaultButton, 0, "", 0)
    End Function
    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal button As MessageBoxButtons, ByVal icon As PrireMex.MsgBox.Icon, ByVal defaultButton As MessageBoxDefaultButton, Optional width As Integer = 0, Optional nomeTasti As String = "", Optional secondsBeforeCloseMsgbox As Integer = 0) As DialogResult
        Return finalShow(text, caption, button, icon, defaultButton, width, nomeTasti, secondsBeforeCloseMsgbox)
    End Function

    Public Shared Function finalShow(ByVal text As String,
                                   ByVal caption As String,
                                   ByVal button As MessageBoxButtons,
                                   ByVal icon As PrireMex.MsgBox.Icon,
                                   ByVal defaultButton As MessageBoxDefaultButton,
                                   ByVal width As Integer,
                                   ByVal nomeTasti As String,
                                   ByVal secondsBeforeCloseMsgbox As Integer) As DialogResult

        ' The first open form serves as the UI-thread target. With no forms open the dialog is
        ' shown on the calling thread as is.
        If Application.OpenForms.Count > 0 Then
            Dim mainForm As Form = Application.OpenForms(0)
            If mainForm.InvokeRequired Then
                Dim ob As New ShowDelegate(AddressOf finalShow)
                ' Invoke blocks until the nested finalShow call returns on the UI thread. Its
                ' boxed DialogResult becomes this call's result.
                Return mainForm.Invoke(ob, text, caption, button, icon, defaultButton, width, nomeTasti, secondsBeforeCloseMsgbox)
            End If
        End If


        ' The icon's number is passed as the beep type, e.g. Information (64) gives
        ' MessageBeep(64). None and any non-positive value use MessageBeep(0). Custom icons from
        ' 1024 up also take the first branch with their raw value.
        If icon > 0 Then
            MessageBeep(CUInt(icon))
        Else
            MessageBeep(0)

        End If

        Dim dlgResult As DialogResult
        ' Using disposes the form after ShowDialog returns. The result is therefore copied out
        ' inside the block.
        Using f As New frmMsgBox
            ' A width of 0 or less leaves the form's designed width.
            If width > 0 Then
                f.Width = width
            End If
            f.setMessage(text, caption, icon, button, defaultButton, nomeTasti)
            f.secondsBeforeCloseMsgbox = secondsBeforeCloseMsgbox
            f.StartPosition = FormStartPosition.CenterScreen
            f.TopMost = True
            f.ShowDialog()
            ' The answer is read from the form's result field, not from ShowDialog's return value.
            dlgResult = f.result
        End Using
        Debug.Print("Return {0}", dlgResult)
        Return dlgResult
    End Function

    Private Shared Function wrapText(ByVal Text As String, ByVal LineLength As Integer) As List(Of String)
        Dim lista As New List(Of String)
        Text = Trim(Text)
        Dim vettore() As String = Text.Split(" ")

        ' A single word longer than a line is cut into equal chunks, with the last one padded with
        ' spaces. Example: 10 characters at LineLength 4 gives rows = Int(2.5)+1 = 3 and lines
        ' "ABCD", "EFGH", "IJ  ".
        If vettore.Length = 1 And vettore(0).Length > LineLength Then
            '1 parola più lunga della lunghezza prevista
            Dim rows As Integer = Int(Text.Length / LineLength) + 1
            Text = Text.PadRight(rows * LineLength)
            For i As Integer = 0 To rows - 1
                Dim s As Integer = i * LineLength
                lista.Add(Text.Substring(s, LineLength))
            Next
        Else
            Dim sb As New System.Text.StringBuilder
            For Each s As String In vettore
                ' A word joins the current line only while the current length plus the word stays
                ' below LineLength. Each word carries a trailing space. Example at LineLength 10:
                ' "ab" gives "ab ", and then "cd" (3+2<10) gives "ab cd ".
                If sb.Length + s.Length < LineLength Then
                    sb.Append(s & " ")
                Else
                    ' For an overlong word, its head fills what is left of the current line. The
                    ' rest is cut into LineLength pieces, and the final piece stays in sb so the
                    ' following words can join it.
                    If s.Length > LineLength Then
                        '// Hmmm... this is just getting too complex at this point
                        '// Just split the string and insert the bits into the string and loop
                        Dim tempString As String = s.Substring(0, LineLength - sb.Length)
                        sb.Append(tempString)
                        lista.Add(sb.ToString)
                        sb = New Text.StringBuilder
                        s = s.Substring(tempString.Length, s.Length - tempString.Length)
                        '// Could just replace the loop with "Substring" use the Int() function to find
                        '// the largest number of lines the string can be split into
                        Dim LoopsToDo As Integer = (Int(s.Length / LineLength) + 1)
                        For LoopCount As Integer = 1 To LoopsToDo
                            If LoopCount = LoopsToDo Then
                                '// Last Line...
                                sb.Append(s & " ")
                            Else
                                tempString = s.Substring(0, LineLength)
                                sb.Append(tempString)
                                lista.Add(sb.ToString)
                                sb = New Text.StringBuilder
                                s = s.Substring(tempString.Length, s.Length - tempString.Length)
                            End If
                        Next
                    Else
                        ' The word does not fit, so the current line is flushed and a new line
                        ' starts with the word.
                        lista.Add(sb.ToString)
                        sb = New Text.StringBuilder(s & " ")
                    End If
                End If
            Next
            ' Adds the last partial line, unless it is empty.
            If sb.Length > 0 Then lista.Add(sb.ToString)
        End If

        Return lista
    End Function

    ''' <summary>
    ''' The first nine members copy MessageBoxIcon values, so some share a number: Error, Hand and
    ''' Stop are 16, Exclamation and Warning are 48, Asterisk and Information are 64. Values from
    ''' 1024 up stand outside that range and are handed to frmMsgBox.setMessage like the others.
    ''' </summary>
    Public Enum Icon
        None = MessageBoxIcon.None
        [Error] = MessageBoxIcon.Error
        Hand = MessageBoxIcon.Hand
        [Stop] = MessageBoxIcon.Stop
        Question = MessageBoxIcon.Question
        Exclamation = MessageBoxIcon.Exclamation
        Warning = MessageBoxIcon.Warning
        Asterisk = MessageBoxIcon.Asterisk
        Information = MessageBoxIcon.Information
        Sorriso = 1024
        Triste = 1025
        Morto = 1026
        Incazzato = 1027
        Bandito = 1028
        Astrologo = 1029
        Caffe = 1030
        Alert = 1031
        Cestino = 1032
        Info = 1033
        Domanda = 1034
        Errore = 1035
        Diavolo = 1036
        Teschio = 1037
    End Enum
End Class
