' Handles the main window's output-settings controls and two background runs: one reports each
' file-grid row in turn, the other converts the videos with an ffmpeg process. Combo boxes for
' frame rate, video bitrate, audio bitrate and sampling rate are mirrored by numeric boxes. The
' source value in each list is marked by a localized suffix, looked up through the Message and
' Msg_String arrays. Nearly every settings change ends in Output_settings_change. Convert_start
' resets the counters and the cancel flag and starts BackgroundWorker1, and its completion handler
' ends or closes the single prcFFMPEG created in Form1_Load, then reports the totals.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output destination folder
    ''' </summary>
    Dim OutputPath As String

    ''' <summary>
    ''' Cleared by Convert_start. When it is True at completion, a still-running ffmpeg is killed
    ''' and no summary, Form6 or folder opening follows.
    ''' </summary>
    Dim BackgroundWorker_cancel As Boolean

    ''' <summary>
    ''' Resolution (width)
    ''' </summary>
    Dim Resolution_W As String

    ''' <summary>
    ''' Resolution (height)
    ''' </summary>
    Dim Resolution_H As String


    ''' <summary>
    ''' Output settings change flag
    ''' </summary>
    Dim Output_settings_change_flg As Boolean

    ''' <summary>
    ''' Original resolution (width)
    ''' </summary>
    Dim Sauce_Resolution_W As String

    ''' <summary>
    ''' Original resolution (height)
    ''' </summary>
    Dim Sauce_Resolution_H As String

    ''' <summary>
    ''' Original video bit rate
    ''' </summary>
    Dim Sauce_Video_Bitrate As String

    ''' <summary>
    ''' Original sampling rate
    ''' </summary>
    Dim Sauce_Sampling_rate As String

    ''' <summary>
    ''' Original audio bit rate
    ''' </summary>
    Dim Sauce_Audio_Bitrate As String

    ''' <summary>
    ''' Original frame rate
    ''' </summary>
    Dim Sauce_Frame_rate As String

    ''' <summary>
    ''' Original display aspect ratio
    ''' </summary>
    Dim Sauce_Aspect_rate As String

    ''' <summary>
    ''' Original channels
    ''' </summary>
    Dim Sauce_Channel As String

    ''' <summary>
    ''' Output video bit rate
    ''' </summary>
    Dim Out_Video_Bitrate As String

    ''' <summary>
    ''' Output frame rate
    ''' </summary>
    Dim Out_Frame_rate As String

    ''' <summary>
    ''' Output resolution
    ''' </summary>
    Dim Out_Resolution As String

    ''' <summary>
    ''' Output sampling rate
    ''' </summary>
    Dim Out_Sampling_rate As String

    ''' <summary>
    '''Output audio bit rate
    ''' </summary>
    Dim Out_Audio_Bitrate As String

    ''' <summary>
    ''' Output display aspect ratio
    ''' </summary>
    Dim Out_Aspect_rate As String

    ''' <summary>
    ''' Output quality level
    ''' </summary>
    Dim Out_Quality As String

    ''' <summary>
    ''' Output channels
    ''' </summary>
    Dim Out_Channel As String

    ''' <summary>
    ''' Number of conversions
    ''' </summary>
    Dim Conversion_Count As Integer

    ''' <summary>
    ''' Conversion completed process
    ''' </summary>
    Dim Conversion_Complete As Integer

    ''' <summary>
    ''' Conversion FAILED
    ''' </summary>
    Dim Conversion_Failed As Integer

    ''' <summary>
    ''' ffmepeg execution
    ''' </summary>
    Dim prcFFMPEG As Process

    ''' <summary>
    ''' The pairs kept in step below are ComboBox7 with NumericUpDown2, ComboBox10 with
    ''' NumericUpDown3, ComboBox11 with NumericUpDown4, ComboBox12 with NumericUpDown5 and TrackBar3
    ''' with NumericUpDown1. GroupBox2 and RadioButton3 to RadioButton7 are opened by ComboBox6, and
    ''' CheckBox4 and CheckBox7 gate RadioButton1-2 and RadioButton8-10.
    ''' </summary>
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox12 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TrackBar3 As System.Windows.Forms.TrackBar
    Friend WithEvents ImageList4 As System.Windows.Forms.ImageList
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' DrawItemEventHandlers when drawing in ComboBox
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">DrawItemEventArgs</param>
    Private Sub ComboBox5_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs)

        '-1 will be returned if there is no Item
        If e.Index = -1 Then Return

        'Get Item Index corresponding to ImageList
        Dim imageListIndex As Integer = ImageList4.Images.IndexOfKey(CStr(ComboBox5.Items(e.Index)))

        '背景を描画する
        e.DrawBackground()

        'フォーカスされている項目にはフォーカス枠を表示する
        e.DrawFocusRectangle()

        '項目のテキストにかかわらず描画位置を指定する
        Dim rct As Rectangle = e.Bounds

        '描画する
        If Not (imageListIndex = -1) Then
            'ImageListから描画
            ImageList4.Draw(e.Graphics, rct.Left, rct.Top, imageListIndex)
            'Itemのテキストを描画
            e.Graphics.DrawString(CStr(ComboBox5.Items(e.Index)), e.Font, New SolidBrush(e.ForeColor), rct.Left + 10 + ImageList4.Images(imageListIndex).Width, rct.Top)

        End If
        ' When the item's text is not a key in ImageList4, only the background and focus frame
        ' have been drawn, so such an item shows no text at all.
        Return


    End Sub

    ''' <summary>
    ''' Reads the output resolution from text of the form label (WxH); any other shape clears
    ''' Resolution_W and Resolution_H. Example: 'HD (1280x720)' splits on '(' into 'HD ' and
    ''' '1280x720)', loses the ')' and splits on 'x' into 1280 and 720.
    ''' </summary>
    Private Sub ComboBox6_TextChanged(sender As Object, e As EventArgs)
        Dim f As Integer
        Dim original As String
        ' Message holds keys and Msg_String the texts at the same index, so a missing key gives -1
        ' and the English suffix is used instead; the later handlers resolve their texts the same
        ' way.
        f = Array.IndexOf(Message, "Msg44")
        If f <> -1 Then
            original = Msg_String(f)
        Else
            original = "< Original >"
        End If

        ' Blank text leaves the stored resolution and the option group as they were.
        If Not (ComboBox6.Text = "") Then
            Out_Resolution = ComboBox6.Text
            Output_settings_change()

            '解像度
            Dim pct() As String = ComboBox6.Text.Split({"("}, System.StringSplitOptions.None)
            If pct.Length = 2 Then
                pct(1) = pct(1).Replace(")", "")
                If pct(1).IndexOf("x"c) > -1 Then
                    Dim prcResolution() As String = pct(1).Split({"x"}, System.StringSplitOptions.None)
                    Resolution_W = prcResolution(0)
                    ' The source entry carries the suffix after the height, so it is removed
                    ' before the height is parsed.
                    Resolution_H = prcResolution(1).Replace(original, "")

                Else
                    Resolution_W = ""
                    Resolution_H = ""
                End If
            Else
                Resolution_W = ""
                Resolution_H = ""
            End If

            ' TryParse leaves its result at 0 when the text is missing or not numeric, so an
            ' unknown size counts as 0 pixels in the comparison below; the If blocks exist only
            ' for the out values.
            Dim ret As Double
            If Double.TryParse(Sauce_Resolution_W, ret) Then
            End If
            Dim ret2 As Double
            If Double.TryParse(Sauce_Resolution_H, ret2) Then
            End If

            Dim oret As Double
            If Double.TryParse(Resolution_W, oret) Then
            End If
            Dim oret2 As Double
            If Double.TryParse(Resolution_H, oret2) Then
            End If

            ' The option group opens only when the output has more pixels than the source.
            ' Example: source 1920x1080 is 2,073,600 pixels and output 1280x720 is 921,600, so the
            ' group is closed; with an unknown source (0) any parsed output opens it, and an
            ' unparsed output (0) never does.
            If (oret * oret2) > (ret * ret2) Then
                GroupBox2.Enabled = True
                RadioButton3.Enabled = True
                RadioButton4.Enabled = True
                RadioButton5.Enabled = True
                RadioButton6.Enabled = True
                RadioButton7.Enabled = True
            Else
                ' Forcing RadioButton3 first means the choice inside the disabled group is always
                ' that one.
                RadioButton3.Checked = True
                GroupBox2.Enabled = False
                RadioButton3.Enabled = False
                RadioButton4.Enabled = False
                RadioButton5.Enabled = False
                RadioButton6.Enabled = False
                RadioButton7.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Keeps NumericUpDown2 and Out_Frame_rate in step with the frame-rate combo.
    ''' </summary>
    Private Sub ComboBox7_TextChanged(sender As Object, e As EventArgs)
        ' Text that matches no list item is ignored, so free typing changes neither Out_Frame_rate
        ' nor NumericUpDown2.
        If ComboBox7.SelectedIndex = -1 Then Exit Sub
        Dim f As Integer
        Dim original As String
        f = Array.IndexOf(Message, "Msg44")
        If f <> -1 Then
            original = Msg_String(f)
        Else
            original = "< Original >"
        End If

        ' Only a change made while the combo has focus is pushed to NumericUpDown2; a selection
        ' made from code, such as by NumericUpDown2_ValueChanged, is not sent back. Example: '30
        ' < Original >' loses its two-space suffix and parses to 30, while '29.97' fails
        ' Integer.TryParse and leaves the numeric box unchanged.
        If ComboBox7.Focused Then
            '送り側の更新
            Dim num As Integer = 0

            Dim cb7t As String = ComboBox7.Text.Replace(Space(2) & original, "")
            If Integer.TryParse(cb7t, num) Then
                If NumericUpDown2.Value <> num Then
                    NumericUpDown2.Value = num
                End If


            End If
        End If


        If Not (ComboBox7.Text = "") Then
            ' The full item text is kept, suffix included.
            Out_Frame_rate = ComboBox7.Text
            Output_settings_change()
        End If

    End Sub

    ''' <summary>
    ''' Non-blank changes in ComboBox8 and ComboBox9 only trigger Output_settings_change; their text
    ''' is not stored here.
    ''' </summary>
    Private Sub ComboBox8_TextChanged(sender As Object, e As EventArgs)
        If Not (ComboBox8.Text = "") Then
            Output_settings_change()
        End If
    End Sub

    Private Sub ComboBox9_TextChanged(sender As Object, e As EventArgs)
        If Not (ComboBox9.Text = "") Then
            Output_settings_change()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ComboBox7, for the video bitrate, NumericUpDown3 and Out_Video_Bitrate.
    ''' </summary>
    Private Sub ComboBox10_TextChanged(sender As Object, e As EventArgs)
        If ComboBox10.SelectedIndex = -1 Then Exit Sub
        Dim f As Integer
        Dim original As String
        f = Array.IndexOf(Message, "Msg44")
        If f <> -1 Then
            original = Msg_String(f)
        Else
            original = "< Original >"
        End If

        If ComboBox10.Focused Then
            '送り側の更新
            Dim num As Integer = 0

            Dim cb10t As String = ComboBox10.Text.Replace(Space(2) & original, "")
            If Integer.TryParse(cb10t, num) Then
                If NumericUpDown3.Value <> num Then
                    NumericUpDown3.Value = num
                End If
            End If
        End If


        If Not (ComboBox10.Text = "") Then
            Out_Video_Bitrate = ComboBox10.Text
            Output_settings_change()
        End If
    End Sub

    ''' <summary>
    ''' With no SelectedIndex check, text typed freely into ComboBox11 is parsed, clamped and stored
    ''' just like a list choice.
    ''' </summary>
    Private Sub ComboBox11_TextChanged(sender As Object, e As EventArgs)

        Dim f As Integer
        Dim original As String
        f = Array.IndexOf(Message, "Msg44")
        If f <> -1 Then
            original = Msg_String(f)
        Else
            original = "< Original >"
        End If

        If ComboBox11.Focused Then
            '送り側の更新
            Dim num As Integer = 0

            Dim cb11t As String = ComboBox11.Text.Replace(Space(2) & original, "")
            If Integer.TryParse(cb11t, num) Then
                ' Clamped as the sampling rate is, since a Value outside Minimum..Maximum throws.
                If num > NumericUpDown4.Maximum Then
                    num = NumericUpDown4.Maximum
                ElseIf num < NumericUpDown4.Minimum Then
                    num = NumericUpDown4.Minimum
                End If
                If NumericUpDown4.Value <> num Then
                    NumericUpDown4.Value = num
                End If
            End If
        End If

        If Not (ComboBox11.Text = "") Then
            Out_Audio_Bitrate = ComboBox11.Text
            Output_settings_change()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as ComboBox11 for the sampling rate: a focused edit is parsed, clamped into
    ''' NumericUpDown5's range and pushed. Example: a typed 96000 with a Maximum of 48000 would set
    ''' 48000, while the combo text stays 96000 in Out_Sampling_rate.
    ''' </summary>
    Private Sub ComboBox12_TextChanged(sender As Object, e As EventArgs)
        Dim f As Integer
        Dim original As String
        f = Array.IndexOf(Message, "Msg44")
        If f <> -1 Then
            original = Msg_String(f)
        Else
            original = "< Original >"
        End If

        If ComboBox12.Focused Then
            '送り側の更新
            Dim num As Integer = 0

            Dim cb12t As String = ComboBox12.Text.Replace(Space(2) & original, "")
            If Integer.TryParse(cb12t, num) Then
                If num > NumericUpDown5.Maximum Then
                    num = NumericUpDown5.Maximum
                ElseIf num < NumericUpDown5.Minimum Then
                    num = NumericUpDown5.Minimum
                End If
                If NumericUpDown5.Value <> num Then
                    NumericUpDown5.Value = num
                End If
            End If
        End If

        If Not (ComboBox12.Text = "") Then
            Out_Sampling_rate = ComboBox12.Text
            Output_settings_change()
        End If
    End Sub

    ''' <summary>
    ''' TrackBar3 moves only when it differs from the typed value; TrackBar3_MouseUp does the
    ''' reverse copy.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs)
        If TrackBar3.Value <> NumericUpDown1.Value Then
            TrackBar3.Value = NumericUpDown1.Value
        End If
        Output_settings_change()
    End Sub

    ''' <summary>
    ''' Selects the frame-rate item matching NumericUpDown2, trying the plain number and then the
    ''' number with the source suffix. When neither exists, the list is rebuilt from
    ''' Output_Frame_rate, and the source rate is marked by replacing its entry or appending one.
    ''' The number is then added if absent and selected. Example: 24, with a source of 30, gives '30
    ''' &lt; Original &gt;' and a new '24' selected at the end before sorting.
    ''' </summary>
    Private Sub NumericUpDown2_ValueChanged(sender As Object, e As EventArgs)
        Dim f As Integer
        Dim original As String
        f = Array.IndexOf(Message, "Msg44")
        If f <> -1 Then
            original = Msg_String(f)
        Else
            original = "< Original >"
        End If

        Dim cb1 As Integer = ComboBox7.FindStringExact(NumericUpDown2.Value.ToString)
        If cb1 = -1 Then
            cb1 = ComboBox7.FindStringExact(NumericUpDown2.Value.ToString & Space(2) & original)
        End If

        ' The early exit also covers no match while nothing is selected (both -1), in which case
        ' the list is neither rebuilt nor sorted.
        If cb1 = ComboBox7.SelectedIndex Then
            Exit Sub
        ElseIf cb1 > -1 Then
            ComboBox7.SelectedIndex = cb1
        Else
            ComboBox7.Items.Clear()
            ComboBox7.Items.AddRange(Output_Frame_rate)
            Dim cb7 As Integer = ComboBox7.FindStringExact(Sauce_Frame_rate)
            If cb7 > -1 Then
                ComboBox7.Items(cb7) = Sauce_Frame_rate & Space(2) & original
                ComboBox7.SelectedIndex = cb7
            Else
                ComboBox7.Items.Add(Sauce_Frame_rate & Space(2) & original)
                ComboBox7.SelectedIndex = ComboBox7.Items.Count - 1
            End If
            ' The source entry is selected first, and this later lookup replaces that selection.
            ' The number's own entry exists after the Add, so the number always ends up selected.
            Dim cb11 As Integer = ComboBox7.FindStringExact(NumericUpDown2.Value.ToString)
            If cb11 = -1 Then
                ComboBox7.Items.Add(NumericUpDown2.Value.ToString)
                ComboBox7.SelectedIndex = ComboBox7.Items.Count - 1
            Else
                ComboBox7.SelectedIndex = cb11
            End If
        End If
        ' ComboBox_Sort gets the item count and the selected text; every path except the early
        ' exit reaches it.
        ComboBox_Sort(ComboBox7, ComboBox7.Items.Count, ComboBox7.Text)

    End Sub

    ''' <summary>
    ''' Same matching and rebuild as NumericUpDown2_ValueChanged, for ComboBox10 and the
    ''' Output_Video_bitrate list.
    ''' </summary>
    Private Sub NumericUpDown3_ValueChanged(sender As Object, e As EventArgs)
        Dim f As Integer
        Dim original As String

        ' Message is tested for Nothing first because Array.IndexOf throws on a null array; the
        ' English suffix is used then.
        If Message Is Nothing Then
            original = "< Original >"
        Else
            f = Array.IndexOf(Message, "Msg44")
            If f <> -1 Then
                original = Msg_String(f)
            Else
                original = "< Original >"
            End If
        End If


        Dim cb10 As Integer = ComboBox10.FindStringExact(NumericUpDown3.Value.ToString)
        If cb10 = -1 Then
            cb10 = ComboBox10.FindStringExact(NumericUpDown3.Value.ToString & Space(2) & original)
        End If

        If cb10 = ComboBox10.SelectedIndex Then
            Exit Sub
        ElseIf cb10 > -1 Then
            ComboBox10.SelectedIndex = cb10
        Else
            ComboBox10.Items.Clear()
            ComboBox10.Items.AddRange(Output_Video_bitrate)
            Dim cb10s As Integer = ComboBox10.FindStringExact(Sauce_Video_Bitrate)
            If cb10s > -1 Then
                ComboBox10.Items(cb10s) = Sauce_Video_Bitrate & Space(2) & original
                ComboBox10.SelectedIndex = cb10s
            Else
                ComboBox10.Items.Add(Sauce_Video_Bitrate & Space(2) & original)
                ComboBox10.SelectedIndex = ComboBox10.Items.Count - 1
            End If

            Dim cb10n As Integer = ComboBox10.FindStringExact(NumericUpDown3.Value.ToString)
            If cb10n = -1 Then
                ComboBox10.Items.Add(NumericUpDown3.Value.ToString)
                ComboBox10.SelectedIndex = ComboBox10.Items.Count - 1
            Else
                ComboBox10.SelectedIndex = cb10n
            End If
        End If
        ComboBox_Sort(ComboBox10, ComboBox10.Items.Count, ComboBox10.Text)

    End Sub

    ''' <summary>
    ''' Same matching and rebuild for ComboBox11 and the Output_Audio_bitrate list, with the Nothing
    ''' guard.
    ''' </summary>
    Private Sub NumericUpDown4_ValueChanged(sender As Object, e As EventArgs)
        Dim f As Integer
        Dim original As String
        If Message Is Nothing Then
            original = "< Original >"
        Else
            f = Array.IndexOf(Message, "Msg44")
            If f <> -1 Then
                original = Msg_String(f)
            Else
                original = "< Original >"
            End If
        End If

        Dim cb11 As Integer = ComboBox11.FindStringExact(NumericUpDown4.Value.ToString)
        If cb11 = -1 Then
            cb11 = ComboBox11.FindStringExact(NumericUpDown4.Value.ToString & Space(2) & original)
        End If

        If cb11 = ComboBox11.SelectedIndex Then
            Exit Sub
        ElseIf cb11 > -1 Then
            ComboBox11.SelectedIndex = cb11
        Else
            ComboBox11.Items.Clear()
            ComboBox11.Items.AddRange(Output_Audio_bitrate)
            Dim cb11s As Integer = ComboBox11.FindStringExact(Sauce_Audio_Bitrate)
            If cb11s > -1 Then
                ComboBox11.Items(cb11s) = Sauce_Audio_Bitrate & Space(2) & original
                ComboBox11.SelectedIndex = cb11s
            Else
                ComboBox11.Items.Add(Sauce_Audio_Bitrate & Space(2) & original)
                ComboBox11.SelectedIndex = ComboBox11.Items.Count - 1
            End If

            Dim cb11n As Integer = ComboBox11.FindStringExact(NumericUpDown4.Value.ToString)
            If cb11n = -1 Then
                ComboBox11.Items.Add(NumericUpDown4.Value.ToString)
                ComboBox11.SelectedIndex = ComboBox11.Items.Count - 1
            Else
                ComboBox11.SelectedIndex = cb11n
            End If
        End If
        ComboBox_Sort(ComboBox11, ComboBox11.Items.Count, ComboBox11.Text)

    End Sub

    ''' <summary>
    ''' Same matching and rebuild for ComboBox12 and the Output_Sampling_rate list, with the Nothing
    ''' guard.
    ''' </summary>
    Private Sub NumericUpDown5_ValueChanged(sender As Object, e As EventArgs)
        Dim f As Integer
        Dim original As String
        If Message Is Nothing Then
            original = "< Original >"
        Else
            f = Array.IndexOf(Message, "Msg44")
            If f <> -1 Then
                original = Msg_String(f)
            Else
                original = "< Original >"
            End If
        End If

        Dim cb12 As Integer = ComboBox12.FindStringExact(NumericUpDown5.Value.ToString)

        If cb12 = -1 Then
            cb12 = ComboBox12.FindStringExact(NumericUpDown5.Value.ToString & Space(2) & original)
        End If

        If cb12 = ComboBox12.SelectedIndex Then
            Exit Sub
        ElseIf cb12 > -1 Then
            ComboBox12.SelectedIndex = cb12
        Else
            ComboBox12.Items.Clear()
            ComboBox12.Items.AddRange(Output_Sampling_rate)
            Dim cb12s As Integer = ComboBox12.FindStringExact(Sauce_Sampling_rate)
            If cb12s > -1 Then
                ComboBox12.Items(cb12s) = Sauce_Sampling_rate & Space(2) & original
                ComboBox12.SelectedIndex = cb12s
            Else
                ComboBox12.Items.Add(Sauce_Sampling_rate & Space(2) & original)
                ComboBox12.SelectedIndex = ComboBox12.Items.Count - 1
            End If
            Dim cb12n As Integer = ComboBox12.FindStringExact(NumericUpDown5.Value.ToString)
            If cb12n = -1 Then
                ComboBox12.Items.Add(NumericUpDown5.Value.ToString)
                ComboBox12.SelectedIndex = ComboBox12.Items.Count - 1
            Else
                ComboBox12.SelectedIndex = cb12n
            End If
        End If
        ComboBox_Sort(ComboBox12, ComboBox12.Items.Count, ComboBox12.Text)

    End Sub

    ''' <summary>
    ''' Copies only on mouse release, so dragging the bar leaves NumericUpDown1 unchanged until the
    ''' button is let go.
    ''' </summary>
    Private Sub TrackBar3_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If NumericUpDown1.Value <> TrackBar3.Value Then
            NumericUpDown1.Value = TrackBar3.Value
        End If
    End Sub

    ''' <summary>
    ''' Check boxes recompute on every change, with no blank test as the combos have.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    ''' <summary>
    ''' Switches between quality mode and bitrate mode. When checked, NumericUpDown1, Label8 and
    ''' TrackBar3 are on and the bitrate controls are off; when unchecked it is the reverse.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs)
        If CheckBox3.Checked Then
            NumericUpDown1.Enabled = True
            Label8.Enabled = True
            TrackBar3.Enabled = True
            Button9.Enabled = False
            NumericUpDown3.Enabled = False
            ComboBox10.Enabled = False

            ' Default quality for the codec named in ComboBox4: &H1E is 30 for AV1, &H1F is 31 for
            ' VP9, 23 for H.264, 3 for Divx and 5 for the rest listed. A codec not listed keeps
            ' the current TrackBar3 value.
            Select Case ComboBox4.Text
                Case "AV1 (AOMedia Video 1)"
                    TrackBar3.Value = &H1E
                Case "Sorenson Spark"
                    TrackBar3.Value = 5
                Case "H.264 (MPEG-4 AVC)"
                    TrackBar3.Value = 23
                Case "Xvid"
                    TrackBar3.Value = 5
                Case "Divx"
                    TrackBar3.Value = 3
                Case "MPEG-1"
                    TrackBar3.Value = 5
                Case "MPEG-2"
                    TrackBar3.Value = 5
                Case "MPEG-4"
                    TrackBar3.Value = 5
                Case "WMV"
                    TrackBar3.Value = 5
                Case "VP8"
                    TrackBar3.Value = 5
                Case "VP9"
                    TrackBar3.Value = &H1F
                Case "Theora"
                    TrackBar3.Value = 5
                Case "FFV1"
                    TrackBar3.Value = 5
            End Select
        Else
            NumericUpDown1.Enabled = False
            Label8.Enabled = False
            TrackBar3.Enabled = False
            Button9.Enabled = True
            NumericUpDown3.Enabled = True
            ComboBox10.Enabled = True
            ' Leaving quality mode puts the source video bitrate back into NumericUpDown3 when it
            ' is set and parses; otherwise the box keeps its last value.
            If Sauce_Video_Bitrate <> Nothing Or Sauce_Video_Bitrate <> "" Then
                Dim ret As Double = 0
                If Double.TryParse(Sauce_Video_Bitrate, ret) Then
                    NumericUpDown3.Value = ret
                End If
            End If
        End If
        ' Recomputation runs in both branches, after the defaults are applied.
        Output_settings_change()
    End Sub

    ''' <summary>
    ''' CheckBox4 only gates RadioButton1 and RadioButton2 here and does not recompute; at
    ''' completion it also chooses Form6 over the summary box.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs)
        If CheckBox4.Checked Then
            RadioButton1.Enabled = True
            RadioButton2.Enabled = True
        Else
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
        End If
    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    ''' <summary>
    ''' CheckBox7 gates RadioButton8 to RadioButton10 and, unlike CheckBox4, also recomputes.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs)
        If CheckBox7.Checked Then
            RadioButton8.Enabled = True
            RadioButton9.Enabled = True
            RadioButton10.Enabled = True
        Else
            RadioButton8.Enabled = False
            RadioButton9.Enabled = False
            RadioButton10.Enabled = False
        End If
        Output_settings_change()
    End Sub

    ''' <summary>
    ''' Each option button recomputes on any check change, being unchecked included, so a switch
    ''' between two buttons can run Output_settings_change twice.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton9_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    Private Sub RadioButton10_CheckedChanged(sender As Object, e As EventArgs)
        Output_settings_change()
    End Sub

    ''' <summary>
    ''' Convert video
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        ' Runs on the worker thread, so all of Convert_video runs off the UI thread.
        Convert_video()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the batch ends or is cancelled. It resolves the localized texts,
    ''' resets the status bar and ends or closes prcFFMPEG. It then reports through Form6 when
    ''' CheckBox4 is checked, otherwise through a message box.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim f As Integer

        ' Each text falls back to its English form when Message lacks the key.
        f = Array.IndexOf(Message, "Msg23")
        Dim tmpNumberoffiles As String
        If f <> -1 Then
            tmpNumberoffiles = Msg_String(f)
        Else
            tmpNumberoffiles = "Number of extracted files : "
        End If

        Dim Msg58 As String
        Dim Msg59 As String
        Dim Msg60 As String
        Dim Msg63 As String
        Dim Msg144 As String
        Dim Msg145 As String
        Dim Msg146 As String
        Dim Msg147 As String

        f = Array.IndexOf(Message, "Msg58")
        If f <> -1 Then
            Msg58 = Msg_String(f)
        Else
            Msg58 = "The conversion could not be completed successfully."
        End If
        f = Array.IndexOf(Message, "Msg59")
        If f <> -1 Then
            Msg59 = Msg_String(f)
        Else
            Msg59 = "Conversion failed"
        End If
        f = Array.IndexOf(Message, "Msg60")
        If f <> -1 Then
            Msg60 = Msg_String(f)
        Else
            Msg60 = "The conversion process is complete."
        End If
        f = Array.IndexOf(Message, "Msg63")
        If f <> -1 Then
            Msg63 = Msg_String(f)
        Else
            Msg63 = "Conversion complete"
        End If
        f = Array.IndexOf(Message, "Msg144")
        If f <> -1 Then
            Msg144 = Msg_String(f)
        Else
            Msg144 = "Number of conversions : "
        End If
        f = Array.IndexOf(Message, "Msg145")
        If f <> -1 Then
            Msg145 = Msg_String(f)
        Else
            Msg145 = "Number of successful conversions : "
        End If
        f = Array.IndexOf(Message, "Msg146")
        If f <> -1 Then
            Msg146 = Msg_String(f)
        Else
            Msg146 = "Output Folder : "
        End If
        f = Array.IndexOf(Message, "Msg147")
        If f <> -1 Then
            Msg147 = Msg_String(f)
        Else
            Msg147 = "Number of conversion failures : "
        End If


        ' The percent label reads '0%' because the bar was zeroed just before, and the first label
        ' shows the grid's row count.
        Control_switch1()
        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel1.Text = tmpNumberoffiles & DataGridView1.Rows.Count.ToString
        ToolStripStatusLabel2.Text = ""
        ToolStripStatusLabel3.Text = ToolStripProgressBar1.Value & "%"

        Reset()

        ' A cancelled run leaves the loop while ffmpeg still runs, so it is ended here.
        If BackgroundWorker_cancel = True AndAlso Not prcFFMPEG.HasExited Then
            prcFFMPEG.Kill()
            prcFFMPEG.WaitForExit()
        End If
        ' Close releases the resources of the shared prcFFMPEG after every run, cancelled or not;
        ' the object itself stays for the next run.
        prcFFMPEG.Close()
        ' Set back to True after each run; Convert_start sets it to False.
        Output_settings_change_flg = True
        ' A cancelled run stops here, before any report or folder opening.
        If BackgroundWorker_cancel = True Then Exit Sub
        If CheckBox4.Checked Then
            Dim f6 As New Form6()
            f6.ShowDialog(Me)
            f6.Dispose()
        Else
            ' Success means at least one completed file. Example: 3 conversions with 2 complete
            ' and 1 failed show the completion text with the output folder; 0 complete shows the
            ' failure text without the folder.
            If Conversion_Complete > 0 Then
                MessageBox.Show(Msg60 & vbCrLf & Msg146 & OutputPath & vbCrLf & Msg144 & Conversion_Count.ToString & vbCrLf & Msg145 & Conversion_Complete.ToString & vbCrLf & Msg147 & Conversion_Failed.ToString, Msg63, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(Msg58 & vbCrLf & Msg144 & Conversion_Count.ToString & vbCrLf & Msg145 & Conversion_Complete.ToString & vbCrLf & Msg147 & Conversion_Failed.ToString, Msg59, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If CheckBox5.Checked = True Then
                ' UseShellExecute lets the shell open the folder path.
                System.Diagnostics.Process.Start(New ProcessStartInfo(OutputPath) With {.UseShellExecute = True})
            End If
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Get information
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        ' Makes sure TempFolder exists, then walks the grid rows. Each row's index goes out as the
        ' progress value, so the progress handler receives a row index, not a percentage.
        Dim f As Integer

        f = Array.IndexOf(Message, "Msg17")
        Dim Msg17 As String
        If f <> -1 Then
            Msg17 = Msg_String(f)
        Else
            Msg17 = "Error"
        End If
        f = Array.IndexOf(Message, "Msg21")
        Dim Msg21 As String
        If f <> -1 Then
            Msg21 = Msg_String(f)
        Else
            Msg21 = "An error has occurred."
        End If


        '実行する処理
        Try
            If Not (Directory.Exists(TempFolder)) Then
                Directory.CreateDirectory(TempFolder)   '一時フォルダが無かった場合は作成する
            End If

            Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
            For Each _row As DataGridViewRow In DataGridView1.Rows
                ' Cancellation is checked before each row, and e.Cancel marks the run as cancelled
                ' for its completion handler.
                If bw.CancellationPending Then
                    e.Cancel = True
                    Exit For
                End If

                '作業の進捗状況を報告する
                bw.ReportProgress(_row.Index)
            Next
        Catch ex As Exception
            ' Any error, including failing to create TempFolder, is shown from the worker and ends
            ' the walk.
            MessageBox.Show(Msg21 & vbCrLf & ex.Message, Msg17, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Creates the application data folder (CreateDirectory does nothing if it exists) and sets -1
    ''' to mark that no row's settings are copied. It also builds psiProcInfo and the one prcFFMPEG
    ''' that RunWorkerCompleted later closes.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs)
        Language_Set("English")
        Directory.CreateDirectory(Application_Data_Path)
        Output_settings_copy_num = -1
        psiProcInfo = New ProcessStartInfo()
        prcFFMPEG = New Process()
        Control_switch4()
    End Sub

    ''' <summary>
    ''' Add videos
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs)
        ' FileNames holds every file picked in the dialog.
        If OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then Add_videos(OpenFileDialog1.FileNames)
    End Sub

    ''' <summary>
    ''' InpErr is reset before the batch, and Set_MediaFile runs once per path in the dialog's
    ''' order.
    ''' </summary>
    Private Sub Add_videos(File_Paths() As String)
        InpErr = 0
        For Each File_Path As String In File_Paths
            Set_MediaFile(File_Path)
        Next
        ' The thumbnail worker ends by selecting the first row and enabling the controls.
        If DataGridView1.Rows.Count > 0 Then BackgroundWorker2.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Any mouse click on a cell refreshes the file information.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        V_File_Info()
    End Sub

    ''' <summary>
    ''' Convert
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs)
        ' The dialog opens at the last output folder; cancelling it keeps OutputPath and starts
        ' nothing.
        FolderBrowserDialog1.SelectedPath = OutputPath
        If FolderBrowserDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        OutputPath = FolderBrowserDialog1.SelectedPath
        Convert_start()
    End Sub

    Private Sub Convert_start()
        ' Convert_video selects each row in turn and reads the settings of the first selected one,
        ' so the selection starts empty.
        DataGridView1.ClearSelection()
        ' The counters start at zero for each batch and are reported by RunWorkerCompleted.
        Conversion_Count = 0
        Conversion_Complete = 0
        Conversion_Failed = 0
        BackgroundWorker_cancel = False
        Conversion_start_time = Now
        Output_settings_change_flg = False
        Control_switch2()
        PreventSleep()
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Cancel
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs)
        ' Only requests cancellation; the run stops when the worker sees CancellationPending.
        BackgroundWorker1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Copy the output settings of the first selected row
    ''' </summary>
    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs)
        ' Nothing happens without a selection. Otherwise the row index is remembered, not its
        ' values, so later edits to that row are what gets pasted.
        If DataGridView1.SelectedRows.Count = 0 Then Exit Sub
        Output_settings_copy_num = DataGridView1.SelectedRows(0).Index
        Control_switch1()
    End Sub

    ''' <summary>
    ''' Paste the copied output settings into every selected row
    ''' </summary>
    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs)
        ' Copies cells 4 to 6 of the remembered row into each selected row; a selected source row
        ' gets its own values back. Output_settings_copy_num is a row index only after
        ' ToolStripButton9 has run.
        For Each Row As DataGridViewRow In DataGridView1.SelectedRows
            For c As Integer = 4 To 6
                Row.Cells(c).Value = DataGridView1.Rows(Output_settings_copy_num).Cells(c).Value
            Next
        Next
    End Sub

    ''' <summary>
    ''' ComboBox3, ComboBox4, ComboBox5 and ComboBox13 only recompute on non-blank text and store
    ''' nothing themselves.
    ''' </summary>
    Private Sub ComboBox3_TextChanged(sender As Object, e As EventArgs)
        If Not (ComboBox3.Text = "") Then
            Output_settings_change()
        End If
    End Sub

    Private Sub ComboBox4_TextChanged(sender As Object, e As EventArgs)
        If Not (ComboBox4.Text = "") Then
            Output_settings_change()
        End If
    End Sub

    Private Sub ComboBox5_TextChanged(sender As Object, e As EventArgs)
        If Not (ComboBox5.Text = "") Then
            Output_settings_change()
        End If
    End Sub

    Private Sub ComboBox13_TextChanged(sender As Object, e As EventArgs)
        If Not (ComboBox13.Text = "") Then
            Output_settings_change()
        End If
    End Sub

End Class
