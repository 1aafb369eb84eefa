' Refreshes the output-settings controls for the selected grid row and writes a three-part text
' summary of them back into that row. Display labels are looked up by key in the Message and
' Msg_String arrays, with English fallbacks. The aspect-ratio, frame-rate, bitrate, sampling-rate
' and channel lists are refilled from the Output_* arrays. In each list the source (Sauce_*) value
' is tagged with the "original" label, and the row's stored (Out_*) value is selected. The
' resolution list is chosen by the selected aspect ratio and limited by the Max_resolution entry
' for the codec name in ComboBox4. Output_settings_change_flg is held False while the controls
' change and set True once cells 4 to 6 are written.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely on form-level state: the Sauce_* fields describe the source file, the Out_*
    ''' fields hold the row's stored choices, and the Output_* arrays supply the preset list items.
    ''' The Out_* values must be loaded before this is called, because every list selection below is
    ''' made from them.
    ''' </summary>
    Private Sub Output_settings()
        ' Both guards are needed because the method ends by writing to SelectedRows(0); with no
        ' rows or no selection it returns before touching any control or the flag.
        If DataGridView1.Rows.Count = 0 Then Exit Sub
        If DataGridView1.SelectedRows.Count = 0 Then Exit Sub

        Dim msg44 As String
        ' Message and Msg_String are used as parallel arrays: the key's position in Message picks
        ' the text in Msg_String. IndexOf returns -1 for a missing key, which selects the English
        ' literal instead. Every label below follows the same pattern.
        Dim i44 = Array.IndexOf(Message, "Msg44")
        If i44 = -1 Then
            msg44 = "< Original >"
        Else
            msg44 = Msg_String(i44)
        End If
        Dim msg153 As String
        Dim i153 = Array.IndexOf(Message, "Msg153")
        If i153 = -1 Then
            msg153 = "Frame rate : "
        Else
            msg153 = Msg_String(i153)
        End If
        Dim msg156 As String
        Dim i156 = Array.IndexOf(Message, "Msg156")
        If i156 = -1 Then
            msg156 = "Bit rate : "
        Else
            msg156 = Msg_String(i156)
        End If
        Dim msg158 As String
        Dim i158 = Array.IndexOf(Message, "Msg158")
        If i158 = -1 Then
            msg158 = "Display aspect ratio : "
        Else
            msg158 = Msg_String(i158)
        End If
        Dim msg160 As String
        Dim i160 = Array.IndexOf(Message, "Msg160")
        If i160 = -1 Then
            msg160 = "Channel : "
        Else
            msg160 = Msg_String(i160)
        End If
        Dim msg161 As String
        Dim i161 = Array.IndexOf(Message, "Msg161")
        If i161 = -1 Then
            msg161 = "Sampling rate : "
        Else
            msg161 = Msg_String(i161)
        End If
        Dim msg163 As String
        Dim i163 = Array.IndexOf(Message, "Msg163")
        If i163 = -1 Then
            msg163 = "Video codec name : "
        Else
            msg163 = Msg_String(i163)
        End If
        Dim msg164 As String
        Dim i164 = Array.IndexOf(Message, "Msg164")
        If i164 = -1 Then
            msg164 = "Video codec : "
        Else
            msg164 = Msg_String(i164)
        End If
        Dim msg165 As String
        Dim i165 = Array.IndexOf(Message, "Msg165")
        If i165 = -1 Then
            msg165 = "Quality Level Adjustment : "
        Else
            msg165 = Msg_String(i165)
        End If
        Dim msg166 As String
        Dim i166 = Array.IndexOf(Message, "Msg166")
        If i166 = -1 Then
            msg166 = "Resolution : "
        Else
            msg166 = Msg_String(i166)
        End If
        Dim msg167 As String
        Dim i167 = Array.IndexOf(Message, "Msg167")
        If i167 = -1 Then
            msg167 = "Audio codec name : "
        Else
            msg167 = Msg_String(i167)
        End If
        Dim msg168 As String
        Dim i168 = Array.IndexOf(Message, "Msg168")
        If i168 = -1 Then
            msg168 = "Audio codec : "
        Else
            msg168 = Msg_String(i168)
        End If
        Dim msg169 As String
        Dim i169 = Array.IndexOf(Message, "Msg169")
        If i169 = -1 Then
            msg169 = "Minterpolate : "
        Else
            msg169 = Msg_String(i169)
        End If
        Dim msg170 As String
        Dim i170 = Array.IndexOf(Message, "Msg170")
        If i170 = -1 Then
            msg170 = "Deinterlace : "
        Else
            msg170 = Msg_String(i170)
        End If
        Dim msg171 As String
        Dim i171 = Array.IndexOf(Message, "Msg171")
        If i171 = -1 Then
            ' msg171 and msg172 are not labels but the on/off words that the summary prints after
            ' the minterpolate, deinterlace, letter box, rotate, quality and bit-rate labels.
            msg171 = "Valid"
        Else
            msg171 = Msg_String(i171)
        End If
        Dim msg172 As String
        Dim i172 = Array.IndexOf(Message, "Msg172")
        If i172 = -1 Then
            msg172 = "Invalid"
        Else
            msg172 = Msg_String(i172)
        End If
        Dim msg182 As String
        Dim i182 = Array.IndexOf(Message, "Msg182")
        If i182 = -1 Then
            msg182 = "Extension : "
        Else
            msg182 = Msg_String(i182)
        End If
        Dim msg191 As String
        Dim i191 = Array.IndexOf(Message, "Msg191")
        If i191 = -1 Then
            msg191 = "Letter box : "
        Else
            msg191 = Msg_String(i191)
        End If
        Dim msg192 As String
        Dim i192 = Array.IndexOf(Message, "Msg192")
        If i192 = -1 Then
            msg192 = "Magnification Filter : "
        Else
            msg192 = Msg_String(i192)
        End If
        Dim msg196 As String
        Dim i196 = Array.IndexOf(Message, "Msg196")
        If i196 = -1 Then
            msg196 = "Rotate : "
        Else
            msg196 = Msg_String(i196)
        End If

        ' Stays False for the whole rebuild. It is set back to True only after the cells are
        ' written, so an exception part way through leaves it False.
        Output_settings_change_flg = False

        ' The row's quality level is restored first. A level that is a number checks CheckBox3,
        ' whose handler sets the codec's default level, so the stored one is set after it.
        ' Unchecking returns NumericUpDown3 to the source bit rate, so the row's own bit rate is
        ' put back after it.
        Dim Out_Quality_Level As Integer
        If Integer.TryParse(Out_Quality, Out_Quality_Level) Then
            CheckBox3.Checked = True
            ' The same level is pushed into NumericUpDown1 and TrackBar3. A stored level outside
            ' either control's Minimum to Maximum range makes the Value setter throw
            ' ArgumentOutOfRangeException.
            NumericUpDown1.Value = Out_Quality_Level
            TrackBar3.Value = Out_Quality_Level
        Else
            Dim Out_Video_Bitrate_Value As Decimal = NumericUpDown3.Value
            CheckBox3.Checked = False
            NumericUpDown3.Value = Out_Video_Bitrate_Value
        End If

        ' Each list is cleared and refilled on every call, so tags and appended entries from a
        ' previously shown row never carry over.
        ComboBox3.Items.Clear()
        ComboBox3.Items.AddRange(Output_Aspect_ratio)

        ' ComboBox6 is only emptied here; its items depend on which aspect ratio ends up selected
        ' in ComboBox3 below.
        ComboBox6.Items.Clear()

        ComboBox7.Items.Clear()
        ComboBox7.Items.AddRange(Output_Frame_rate)
        ComboBox10.Items.Clear()
        ComboBox10.Items.AddRange(Output_Video_bitrate)
        ComboBox11.Items.Clear()
        ComboBox11.Items.AddRange(Output_Audio_bitrate)
        ComboBox12.Items.Clear()
        ComboBox12.Items.AddRange(Output_Sampling_rate)
        ComboBox13.Items.Clear()
        ComboBox13.Items.AddRange(Output_Channel)

        ' Max_resolution is a two-column table: column 0 is compared with the codec name in
        ' ComboBox4 and column 1 is parsed as a maximum pixel count. If several rows match, the
        ' last one wins. If none match, the limit stays 0. Double.Parse throws when a matching
        ' column 1 is not numeric.
        Dim max_resolution_width_height As Double
        For i = 0 To Max_resolution.GetLength(0) - 1
            If Max_resolution(i, 0) = ComboBox4.Text Then
                max_resolution_width_height = Double.Parse(Max_resolution(i, 1))
            End If
        Next
        ' The source value, if it is in the list and not already tagged, is renamed in place to
        ' value + two spaces + msg44. For example, "16:9" becomes "16:9  < Original >" when the
        ' fallback label is used.
        If ComboBox3.FindStringExact(Sauce_Aspect_rate) > -1 And ComboBox3.FindStringExact(Sauce_Aspect_rate & Space(2) & msg44) = -1 Then
            ComboBox3.Items.Item(ComboBox3.FindStringExact(Sauce_Aspect_rate)) = Sauce_Aspect_rate & Space(2) & msg44
        End If
        ' The stored value is selected by exact text first, then in its tagged form. If neither
        ' exists, it is appended, tagged when it equals the source value, and the new last item is
        ' selected, so the stored choice is always present.
        If ComboBox3.FindStringExact(Out_Aspect_rate) > -1 Then
            ComboBox3.SelectedIndex = ComboBox3.FindStringExact(Out_Aspect_rate)
        ElseIf ComboBox3.FindStringExact(Out_Aspect_rate & Space(2) & msg44) > -1 Then
            ComboBox3.SelectedIndex = ComboBox3.FindStringExact(Out_Aspect_rate & Space(2) & msg44)
        Else
            If Sauce_Aspect_rate = Out_Aspect_rate Then
                ComboBox3.Items.Add(Out_Aspect_rate & Space(2) & msg44)
                ComboBox3.SelectedIndex = ComboBox3.Items.Count - 1
            Else
                ComboBox3.Items.Add(Out_Aspect_rate)
                ComboBox3.SelectedIndex = ComboBox3.Items.Count - 1
            End If
        End If

        ' The preset group is chosen by substring search on the displayed text, so a tagged entry
        ' such as "4:3  < Original >" still picks the 4:3 list. The first ratio found in this
        ' chain of tests wins.
        If ComboBox3.Text.IndexOf("16:9") > -1 Then
            ' Each preset must look like "label (W x H)". The text after the first "(" has ")"
            ' removed and is split on "x". For example, "HD (1280 x 720)" gives " 1280 " and "
            ' 720", which Double.TryParse reads as 1280 and 720 despite the spaces. An item
            ' without "(" throws at item_split(1).
            For Each item As String In Output_Resolution_16_9
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                ' Both start at 0, so a part that fails to parse leaves its dimension at 0 and the
                ' product at 0.
                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                ' Only presets whose pixel count is within the codec limit are listed. Because the
                ' test is <=, 1920 x 1080 = 2,073,600 passes a limit of exactly 2,073,600.
                If w * h <= max_resolution_width_height Then
                    ' Sauce_Resolution_W and Sauce_Resolution_H are compared as text against the
                    ' parsed numbers formatted without decimals. "1920" matches 1920, but a source
                    ' value written as "1920.0" would not, and that preset would then stay
                    ' untagged.
                    If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                        ComboBox6.Items.Add(item & Space(2) & msg44)
                    Else
                        ComboBox6.Items.Add(item)
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("16:10") > -1 Then
            ' Same parsing, limit check and source tagging as the 16:9 branch, applied to the
            ' 16:10 presets; the branches below repeat this for the remaining ratios.
            For Each item As String In Output_Resolution_16_10
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                        ComboBox6.Items.Add(item & Space(2) & msg44)
                    Else
                        ComboBox6.Items.Add(item)
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("4:3") > -1 Then
            For Each item As String In Output_Resolution_4_3
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If w * h <= max_resolution_width_height Then
                        If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                            ComboBox6.Items.Add(item & Space(2) & msg44)
                        Else
                            ComboBox6.Items.Add(item)
                        End If
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("3:2") > -1 Then
            For Each item As String In Output_Resolution_3_2
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If w * h <= max_resolution_width_height Then
                        If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                            ComboBox6.Items.Add(item & Space(2) & msg44)
                        Else
                            ComboBox6.Items.Add(item)
                        End If
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("5:4") > -1 Then
            For Each item As String In Output_Resolution_5_4
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If w * h <= max_resolution_width_height Then
                        If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                            ComboBox6.Items.Add(item & Space(2) & msg44)
                        Else
                            ComboBox6.Items.Add(item)
                        End If
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("11:9") > -1 Then
            For Each item As String In Output_Resolution_11_9
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If w * h <= max_resolution_width_height Then
                        If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                            ComboBox6.Items.Add(item & Space(2) & msg44)
                        Else
                            ComboBox6.Items.Add(item)
                        End If
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("15:9") > -1 Then
            For Each item As String In Output_Resolution_15_9
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If w * h <= max_resolution_width_height Then
                        If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                            ComboBox6.Items.Add(item & Space(2) & msg44)
                        Else
                            ComboBox6.Items.Add(item)
                        End If
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("25:16") > -1 Then
            For Each item As String In Output_Resolution_25_16
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If w * h <= max_resolution_width_height Then
                        If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                            ComboBox6.Items.Add(item & Space(2) & msg44)
                        Else
                            ComboBox6.Items.Add(item)
                        End If
                    End If
                End If
            Next
        ElseIf ComboBox3.Text.IndexOf("256:135") > -1 Then
            For Each item As String In Output_Resolution_256_135
                Dim item_split As String() = item.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w As Double = 0
                Dim h As Double = 0
                If Double.TryParse(item_resolution(0), w) = True Then
                End If
                If Double.TryParse(item_resolution(1), h) = True Then
                End If
                If w * h <= max_resolution_width_height Then
                    If Sauce_Resolution_W = w.ToString("0") And Sauce_Resolution_H = h.ToString("0") Then
                        ComboBox6.Items.Add(item & Space(2) & msg44)
                    Else
                        ComboBox6.Items.Add(item)
                    End If
                End If
            Next
        Else
            ' No known ratio appears in the text, so the list holds only the source's own
            ' resolution. It is tagged and built in the "ratio (W x H)" form that the nearest-size
            ' search below parses.
            ComboBox6.Items.Add(Sauce_Aspect_rate & " (" & Sauce_Resolution_W & " x " & Sauce_Resolution_H & ")" & Space(2) & msg44)
        End If

        ' Selection is tried in order: exact text, then the tagged form, then the first item
        ' containing Out_Resolution anywhere. An empty Out_Resolution matches the first item,
        ' because String.IndexOf("") returns 0.
        If ComboBox6.FindStringExact(Out_Resolution) > -1 Then
            ComboBox6.SelectedIndex = ComboBox6.FindStringExact(Out_Resolution)
        ElseIf ComboBox6.FindStringExact(Out_Resolution & Space(2) & msg44) > -1 Then
            ComboBox6.SelectedIndex = ComboBox6.FindStringExact(Out_Resolution & Space(2) & msg44)
        Else
            Dim index As Integer = -1
            For Each resolution In ComboBox6.Items
                index = index + 1
                If resolution.IndexOf(Out_Resolution) > -1 Then
                    ComboBox6.SelectedIndex = index
                    Exit For
                End If
            Next
        End If
        ' Still nothing selected and the output ratio equals the source's: the source resolution
        ' is appended in tagged form and selected, so the original size remains choosable.
        If ComboBox6.SelectedIndex = -1 And Sauce_Aspect_rate = Out_Aspect_rate Then
            ComboBox6.Items.Add(Sauce_Aspect_rate & " (" & Sauce_Resolution_W & " x " & Sauce_Resolution_H & ")" & Space(2) & msg44)
            ComboBox6.SelectedIndex = ComboBox6.Items.Count - 1
        ElseIf ComboBox6.SelectedIndex = -1 Then
            ' Otherwise the item whose pixel count is nearest the source's is chosen. Example: a
            ' source of 1440 x 1080 gives 1,555,200. 1280 x 720 (921,600) differs by 633,600 and
            ' 1920 x 1080 (2,073,600) differs by 518,400, so 1920 x 1080 wins. Because the
            ' comparison is strict <, the earlier item wins a tie.
            Dim index As Integer = -1
            Dim num As Integer = -1
            Dim min As Double = 9999999999
            Dim w As Double = 0
            Dim h As Double = 0
            Dim wh As Double
            If Double.TryParse(Sauce_Resolution_W, w) = True Then
            End If
            If Double.TryParse(Sauce_Resolution_H, h) = True Then
            End If
            wh = w * h
            For Each resolution In ComboBox6.Items
                index = index + 1
                ' List items are parsed like the presets, so every entry in ComboBox6 has to
                ' contain "(" or this line throws.
                Dim item_split As String() = resolution.Split("(")
                Dim item_replace As String = item_split(1).Replace(")", "")
                Dim item_resolution As String() = item_replace.Split("x")

                Dim w1 As Double = 0
                Dim h1 As Double = 0
                If Double.TryParse(item_resolution(0), w1) = True Then
                End If
                If Double.TryParse(item_resolution(1), h1) = True Then
                End If
                Dim wh1 = w1 * h1
                If Math.Abs(wh - wh1) < min Then
                    min = Math.Abs(wh - wh1)
                    num = index
                End If
            Next
            ' An empty list, as for a codec name with no Max_resolution row, leaves no selection.
            If num <> -1 Then
                ComboBox6.SelectedIndex = num
            ElseIf ComboBox6.Items.Count > 0 Then
                ComboBox6.SelectedIndex = 0
            End If
        End If

        ' Frame rate follows the same tag, select-or-append pattern as the aspect ratio; video
        ' bitrate, audio bitrate and sampling rate below repeat it.
        If ComboBox7.FindStringExact(Sauce_Frame_rate) > -1 And ComboBox7.FindStringExact(Sauce_Frame_rate & Space(2) & msg44) = -1 Then
            ComboBox7.Items(ComboBox7.FindStringExact(Sauce_Frame_rate)) = Sauce_Frame_rate & Space(2) & msg44
        End If
        If ComboBox7.FindStringExact(Out_Frame_rate) > -1 Then
            ComboBox7.SelectedIndex = ComboBox7.FindStringExact(Out_Frame_rate)
        ElseIf ComboBox7.FindStringExact(Out_Frame_rate & Space(2) & msg44) > -1 Then
            ComboBox7.SelectedIndex = ComboBox7.FindStringExact(Out_Frame_rate & Space(2) & msg44)
        Else
            If Sauce_Frame_rate = Out_Frame_rate Then
                ComboBox7.Items.Add(Out_Frame_rate & Space(2) & msg44)
                ComboBox7.SelectedIndex = ComboBox7.Items.Count - 1
            Else
                ComboBox7.Items.Add(Out_Frame_rate)
                ComboBox7.SelectedIndex = ComboBox7.Items.Count - 1
            End If
        End If

        ' ComboBox_Sort is called only after the selection is settled and is given the list's item
        ' count and its currently selected text.
        ComboBox_Sort(ComboBox7, ComboBox7.Items.Count, ComboBox7.Text)

        ' Video bitrate: the source value is tagged, then the stored Out_Video_Bitrate is selected
        ' or appended.
        If ComboBox10.FindStringExact(Sauce_Video_Bitrate) > -1 And ComboBox10.FindStringExact(Sauce_Video_Bitrate & Space(2) & msg44) = -1 Then
            ComboBox10.Items(ComboBox10.FindStringExact(Sauce_Video_Bitrate)) = Sauce_Video_Bitrate & Space(2) & msg44
        End If
        If ComboBox10.FindStringExact(Out_Video_Bitrate) > -1 Then
            ComboBox10.SelectedIndex = ComboBox10.FindStringExact(Out_Video_Bitrate)
        ElseIf ComboBox10.FindStringExact(Out_Video_Bitrate & Space(2) & msg44) > -1 Then
            ComboBox10.SelectedIndex = ComboBox10.FindStringExact(Out_Video_Bitrate & Space(2) & msg44)
        Else
            If Sauce_Video_Bitrate = Out_Video_Bitrate Then
                ComboBox10.Items.Add(Out_Video_Bitrate & Space(2) & msg44)
                ComboBox10.SelectedIndex = ComboBox10.Items.Count - 1
            Else
                ComboBox10.Items.Add(Out_Video_Bitrate)
                ComboBox10.SelectedIndex = ComboBox10.Items.Count - 1
            End If
        End If

        ComboBox_Sort(ComboBox10, ComboBox10.Items.Count, ComboBox10.Text)

        ' Audio bitrate list, handled exactly like the video bitrate list above.
        If ComboBox11.FindStringExact(Sauce_Audio_Bitrate) > -1 And ComboBox11.FindStringExact(Sauce_Audio_Bitrate & Space(2) & msg44) = -1 Then
            ComboBox11.Items(ComboBox11.FindStringExact(Sauce_Audio_Bitrate)) = Sauce_Audio_Bitrate & Space(2) & msg44
        End If
        If ComboBox11.FindStringExact(Out_Audio_Bitrate) > -1 Then
            ComboBox11.SelectedIndex = ComboBox11.FindStringExact(Out_Audio_Bitrate)
        ElseIf ComboBox11.FindStringExact(Out_Audio_Bitrate & Space(2) & msg44) > -1 Then
            ComboBox11.SelectedIndex = ComboBox11.FindStringExact(Out_Audio_Bitrate & Space(2) & msg44)
        Else
            If Sauce_Audio_Bitrate = Out_Audio_Bitrate Then
                ComboBox11.Items.Add(Out_Audio_Bitrate & Space(2) & msg44)
                ComboBox11.SelectedIndex = ComboBox11.Items.Count - 1
            Else
                ComboBox11.Items.Add(Out_Audio_Bitrate)
                ComboBox11.SelectedIndex = ComboBox11.Items.Count - 1
            End If
        End If

        ComboBox_Sort(ComboBox11, ComboBox11.Items.Count, ComboBox11.Text)

        ' Sampling rate list, handled exactly like the bitrate lists.
        If ComboBox12.FindStringExact(Sauce_Sampling_rate) > -1 And ComboBox12.FindStringExact(Sauce_Sampling_rate & Space(2) & msg44) = -1 Then
            ComboBox12.Items(ComboBox12.FindStringExact(Sauce_Sampling_rate)) = Sauce_Sampling_rate & Space(2) & msg44
        End If
        If ComboBox12.FindStringExact(Out_Sampling_rate) > -1 Then
            ComboBox12.SelectedIndex = ComboBox12.FindStringExact(Out_Sampling_rate)
        ElseIf ComboBox12.FindStringExact(Out_Sampling_rate & Space(2) & msg44) > -1 Then
            ComboBox12.SelectedIndex = ComboBox12.FindStringExact(Out_Sampling_rate & Space(2) & msg44)
        Else
            If Sauce_Sampling_rate = Out_Sampling_rate Then
                ComboBox12.Items.Add(Out_Sampling_rate & Space(2) & msg44)
                ComboBox12.SelectedIndex = ComboBox12.Items.Count - 1
            Else
                ComboBox12.Items.Add(Out_Sampling_rate)
                ComboBox12.SelectedIndex = ComboBox12.Items.Count - 1
            End If
        End If

        ComboBox_Sort(ComboBox12, ComboBox12.Items.Count, ComboBox12.Text)

        ' The source's channel is tagged, or appended tagged, and selected. The row's stored
        ' channel then takes the selection when the list holds it.
        If ComboBox13.FindStringExact(Sauce_Channel) > -1 And ComboBox13.FindStringExact(Sauce_Channel & Space(2) & msg44) = -1 Then
            ComboBox13.Items.Item(ComboBox13.FindStringExact(Sauce_Channel)) = Sauce_Channel & Space(2) & msg44
            ComboBox13.SelectedIndex = ComboBox13.FindStringExact(Sauce_Channel & Space(2) & msg44)
        Else
            ComboBox13.Items.Add(Sauce_Channel & Space(2) & msg44)
            ComboBox13.SelectedIndex = ComboBox13.Items.Count - 1
        End If
        ' Only an exact match moves the selection. When Out_Channel equals Sauce_Channel, the
        ' untagged text is no longer in the list, so the tagged source entry chosen above stays
        ' selected, which is the same channel.
        If ComboBox13.FindStringExact(Out_Channel) > -1 Then
            ComboBox13.SelectedIndex = ComboBox13.FindStringExact(Out_Channel)
        End If

        ' Output1 collects the video settings, Output2 the quality, filter and container settings,
        ' and Output3 the audio settings. Lines within each are joined with CRLF.
        Dim Output1 As String
        Dim Output2 As String
        Dim Output3 As String

        Output1 = msg163 & ComboBox4.Text
        Output1 = Output1 & vbCrLf & msg164 & ComboBox8.Text
        ' The displayed text is used as it stands, so a tagged selection carries its "original"
        ' suffix into the summary; the same holds for every ComboBox value below.
        Output1 = Output1 & vbCrLf & msg166 & ComboBox6.Text

        ' Quality mode and bit rate exclude each other in the summary. When CheckBox3 is checked,
        ' the quality line shows TrackBar3's value and bit rate shows the off word. When it is
        ' unchecked, quality shows the off word and bit rate shows ComboBox10's text.
        If CheckBox3.Checked = True Then
            Output2 = msg165 & TrackBar3.Value
            Output1 = Output1 & vbCrLf & msg156 & msg172
        Else
            Output2 = msg165 & msg172
            Output1 = Output1 & vbCrLf & msg156 & ComboBox10.Text
        End If

        Output1 = Output1 & vbCrLf & msg153 & ComboBox7.Text
        Output1 = Output1 & vbCrLf & msg158 & ComboBox3.Text
        ' CheckBox2, CheckBox1 and CheckBox6 each add one on/off line: minterpolate, deinterlace
        ' and letter box respectively.
        If CheckBox2.Checked = True Then
            Output2 = Output2 & vbCrLf & msg169 & msg171
        Else
            Output2 = Output2 & vbCrLf & msg169 & msg172
        End If
        If CheckBox1.Checked = True Then
            Output2 = Output2 & vbCrLf & msg170 & msg171
        Else
            Output2 = Output2 & vbCrLf & msg170 & msg172
        End If
        If CheckBox6.Checked = True Then
            Output2 = Output2 & vbCrLf & msg191 & msg171
        Else
            Output2 = Output2 & vbCrLf & msg191 & msg172
        End If
        ' The rotate line names the angle of the checked radio button among 8, 9 and 10. If
        ' CheckBox7 is checked but none of them is, no rotate line is added at all.
        If CheckBox7.Checked = True Then
            If RadioButton8.Checked = True Then
                Output2 = Output2 & vbCrLf & msg196 & msg171 & " (90)"
            ElseIf RadioButton9.Checked = True Then
                Output2 = Output2 & vbCrLf & msg196 & msg171 & " (180)"
            ElseIf RadioButton10.Checked = True Then
                Output2 = Output2 & vbCrLf & msg196 & msg171 & " (270)"
            End If
        Else
            Output2 = Output2 & vbCrLf & msg196 & msg172
        End If
        ' The magnification filter line uses the checked radio button's own caption; with none of
        ' RadioButton3 to RadioButton7 checked, the line is omitted.
        If RadioButton3.Checked = True Then
            Output2 = Output2 & vbCrLf & msg192 & RadioButton3.Text
        ElseIf RadioButton4.Checked = True Then
            Output2 = Output2 & vbCrLf & msg192 & RadioButton4.Text
        ElseIf RadioButton5.Checked = True Then
            Output2 = Output2 & vbCrLf & msg192 & RadioButton5.Text
        ElseIf RadioButton6.Checked = True Then
            Output2 = Output2 & vbCrLf & msg192 & RadioButton6.Text
        ElseIf RadioButton7.Checked = True Then
            Output2 = Output2 & vbCrLf & msg192 & RadioButton7.Text
        End If
        ' Extension is the form-level value, appended without change as the last line of Output2.
        Output2 = Output2 & vbCrLf & msg182 & Extension

        ' Audio codec name, codec, channel, bit rate and sampling rate, in that order; the
        ' bit-rate label msg156 is shared with the video summary.
        Output3 = msg167 & ComboBox5.Text
        Output3 = Output3 & vbCrLf & msg168 & ComboBox9.Text
        Output3 = Output3 & vbCrLf & msg160 & ComboBox13.Text
        Output3 = Output3 & vbCrLf & msg156 & ComboBox11.Text
        Output3 = Output3 & vbCrLf & msg161 & ComboBox12.Text

        ' Only the first entry of SelectedRows is updated, even when several rows are selected;
        ' cells 4, 5 and 6 receive the video, settings and audio summaries.
        DataGridView1.SelectedRows(0).Cells(4).Value = Output1
        DataGridView1.SelectedRows(0).Cells(5).Value = Output2
        DataGridView1.SelectedRows(0).Cells(6).Value = Output3
        ' Set True only here, after every control and all three cells reflect the row.
        Output_settings_change_flg = True
    End Sub

End Class
