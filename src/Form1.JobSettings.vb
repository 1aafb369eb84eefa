' Shows the output-option controls as readable text in the selected job-list row, and parses that
' text back into FFmpeg command-line fragments kept in form fields. Output_settings_change writes
' three multi-line blocks of label-plus-value lines into cells 4, 5 and 6 of the selected
' DataGridView1 row. Get_Output_settings splits those cells, finds each line by its localized
' label and turns the values into options such as -crf, -b:v, -s, -ar or -vf filters. Both methods
' look up labels through the parallel Message and Msg_String arrays with the same English
' fallbacks, so the text one writes is the text the other reads. ComboBox_Sort reorders numeric
' combo entries, and Control_switch1 and Control_switch2 set which tabs and tool items can be
' used.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Other Methods"
    '   Get the output information from the output options screen and display it in the job list.
    Private Sub Output_settings_change()
        ' Both guards must pass before anything changes: a row must be selected, because the
        ' result goes into SelectedRows(0), and Output_settings_change_flg must be True; otherwise
        ' the row text stays as it was.
        If DataGridView1.SelectedRows.Count < 1 Then Exit Sub
        If Output_settings_change_flg = False Then Exit Sub

        Dim Str_Msg153 As String
        Dim Str_Msg156 As String
        Dim Str_Msg158 As String
        Dim Str_Msg160 As String
        Dim Str_Msg161 As String
        Dim Str_Msg163 As String
        Dim Str_Msg164 As String
        Dim Str_Msg165 As String
        Dim Str_Msg166 As String
        Dim Str_Msg167 As String
        Dim Str_Msg168 As String
        Dim Str_Msg169 As String
        Dim Str_Msg170 As String
        Dim Str_Msg171 As String
        Dim Str_Msg172 As String
        Dim Str_Msg182 As String
        Dim Str_Msg191 As String
        Dim Str_Msg192 As String
        Dim Str_Msg196 As String
        Dim Str_Letter_box As String
        Dim Str_Minterpolate As String
        Dim Str_Deinterlace As String
        Dim Str_Rotate As String = ""
        Dim Str_Magnification_filter_name As String = ""

        ' Each label is found by position: the key's index in Message picks the localized text at
        ' the same index in Msg_String, and a missing key falls back to the English text.
        ' Get_Output_settings does the same lookups, so a label changed here must change there
        ' too, or that line will not be recognized when parsed.
        Dim Index As Integer = Array.IndexOf(Message, "Msg153") '   Frame rate : 
        If Index <> -1 Then
            Str_Msg153 = Msg_String(Index)
        Else
            Str_Msg153 = "Frame rate : "
        End If

        Index = Array.IndexOf(Message, "Msg156") '   Bit rate : 
        If Index <> -1 Then
            Str_Msg156 = Msg_String(Index)
        Else
            Str_Msg156 = "Bit rate : "
        End If

        Index = Array.IndexOf(Message, "Msg158") '   Display aspect ratio : 
        If Index <> -1 Then
            Str_Msg158 = Msg_String(Index)
        Else
            Str_Msg158 = "Display aspect ratio : "
        End If

        Index = Array.IndexOf(Message, "Msg160") '   Channel : 
        If Index <> -1 Then
            Str_Msg160 = Msg_String(Index)
        Else
            Str_Msg160 = "Channel : "
        End If

        Index = Array.IndexOf(Message, "Msg161") '   Sampling rate : 
        If Index <> -1 Then
            Str_Msg161 = Msg_String(Index)
        Else
            Str_Msg161 = "Sampling rate : "
        End If

        Index = Array.IndexOf(Message, "Msg163") '   Video codec name : 
        If Index <> -1 Then
            Str_Msg163 = Msg_String(Index)
        Else
            Str_Msg163 = "Video codec name : "
        End If

        Index = Array.IndexOf(Message, "Msg164") '   Video codec : 
        If Index <> -1 Then
            Str_Msg164 = Msg_String(Index)
        Else
            Str_Msg164 = "Video codec : "
        End If

        Index = Array.IndexOf(Message, "Msg165") '   Quality Level Adjustment : 
        If Index <> -1 Then
            Str_Msg165 = Msg_String(Index)
        Else
            Str_Msg165 = "Quality Level Adjustment : "
        End If

        Index = Array.IndexOf(Message, "Msg166") '   Resolution : 
        If Index <> -1 Then
            Str_Msg166 = Msg_String(Index)
        Else
            Str_Msg166 = "Resolution : "
        End If

        Index = Array.IndexOf(Message, "Msg167") '   Audio codec name : 
        If Index <> -1 Then
            Str_Msg167 = Msg_String(Index)
        Else
            Str_Msg167 = "Audio codec name : "
        End If

        Index = Array.IndexOf(Message, "Msg168") '   Audio codec : 
        If Index <> -1 Then
            Str_Msg168 = Msg_String(Index)
        Else
            Str_Msg168 = "Audio codec : "
        End If

        Index = Array.IndexOf(Message, "Msg169") '   Minterpolate : 
        If Index <> -1 Then
            Str_Msg169 = Msg_String(Index)
        Else
            Str_Msg169 = "Minterpolate : "
        End If

        Index = Array.IndexOf(Message, "Msg170") '   Deinterlace : 
        If Index <> -1 Then
            Str_Msg170 = Msg_String(Index)
        Else
            Str_Msg170 = "Deinterlace : "
        End If

        ' Msg171 and Msg172 are the on and off words, and they act as flags inside the row text.
        ' Get_Output_settings compares parsed values to them exactly, or searches for them.
        Index = Array.IndexOf(Message, "Msg171") '   Valid
        If Index <> -1 Then
            Str_Msg171 = Msg_String(Index)
        Else
            Str_Msg171 = "Valid"
        End If

        Index = Array.IndexOf(Message, "Msg172") '   Invalid
        If Index <> -1 Then
            Str_Msg172 = Msg_String(Index)
        Else
            Str_Msg172 = "Invalid"
        End If

        Index = Array.IndexOf(Message, "Msg182") '   Extension : 
        If Index <> -1 Then
            Str_Msg182 = Msg_String(Index)
        Else
            Str_Msg182 = "Extension : "
        End If

        Index = Array.IndexOf(Message, "Msg191") '   Letter box : 
        If Index <> -1 Then
            Str_Msg191 = Msg_String(Index)
        Else
            Str_Msg191 = "Letter box : "
        End If

        Index = Array.IndexOf(Message, "Msg192") '   Magnification Filter : 
        If Index <> -1 Then
            Str_Msg192 = Msg_String(Index)
        Else
            Str_Msg192 = "Magnification Filter : "
        End If

        Index = Array.IndexOf(Message, "Msg196") '   Rotate : 
        If Index <> -1 Then
            Str_Msg196 = Msg_String(Index)
        Else
            Str_Msg196 = "Rotate : "
        End If
        '-------------------------------------------------------------------------------------------
        Dim Stemp1 As String
        Dim Stemp2 As String
        Dim Stemp3 As String

        Dim Str_Quality_Level As String
        Dim Str_Video_Bitrate As String

        ' Each check box becomes the localized on or off word, so with the fallback text a checked
        ' CheckBox1 is shown as "Valid".
        If CheckBox1.Checked = True Then
            Str_Deinterlace = Str_Msg171
        Else
            Str_Deinterlace = Str_Msg172
        End If

        If CheckBox2.Checked = True Then
            Str_Minterpolate = Str_Msg171
        Else
            Str_Minterpolate = Str_Msg172
        End If

        If CheckBox6.Checked = True Then
            Str_Letter_box = Str_Msg171
        Else
            Str_Letter_box = Str_Msg172
        End If

        ' Rotation is written as the on word plus the angle in brackets, such as "Valid (90)", and
        ' Get_Output_settings reads back the number inside the brackets. If CheckBox7 is checked
        ' but none of the three angle buttons is, Str_Rotate stays empty.
        If CheckBox7.Checked = True Then
            If RadioButton8.Checked = True Then
                Str_Rotate = Str_Msg171 & " (90)"
            ElseIf RadioButton9.Checked = True Then
                Str_Rotate = Str_Msg171 & " (180)"
            ElseIf RadioButton10.Checked = True Then
                Str_Rotate = Str_Msg171 & " (270)"
            End If
        Else
            Str_Rotate = Str_Msg172
        End If

        ' The filter is stored as the checked radio button's display text; if none of RadioButton3
        ' to RadioButton7 is checked, the name is left empty.
        If RadioButton3.Checked = True Then
            Str_Magnification_filter_name = RadioButton3.Text
        ElseIf RadioButton4.Checked = True Then
            Str_Magnification_filter_name = RadioButton4.Text
        ElseIf RadioButton5.Checked = True Then
            Str_Magnification_filter_name = RadioButton5.Text
        ElseIf RadioButton6.Checked = True Then
            Str_Magnification_filter_name = RadioButton6.Text
        ElseIf RadioButton7.Checked = True Then
            Str_Magnification_filter_name = RadioButton7.Text
        End If

        ' Quality level and video bit rate exclude each other. Checked, the quality line carries
        ' the TrackBar3 value and the bit-rate line says off, such as "Quality Level Adjustment :
        ' 23" and "Bit rate : Invalid". Unchecked, the quality line says off and the bit rate
        ' comes from ComboBox10.
        If CheckBox3.Checked = True Then
            Str_Quality_Level = Str_Msg165 & TrackBar3.Value
            Str_Video_Bitrate = Str_Msg156 & Str_Msg172
        Else
            Str_Quality_Level = Str_Msg165 & Str_Msg172
            Str_Video_Bitrate = Str_Msg156 & ComboBox10.Text
        End If
        '-------------------------------------------------------------------------------------------
        Stemp1 = Str_Msg163 & ComboBox4.Text
        Stemp1 = Stemp1 & vbCrLf & Str_Msg164 & ComboBox8.Text
        Stemp1 = Stemp1 & vbCrLf & Str_Msg166 & ComboBox6.Text
        Stemp1 = Stemp1 & vbCrLf & Str_Video_Bitrate
        Stemp1 = Stemp1 & vbCrLf & Str_Msg153 & ComboBox7.Text
        Stemp1 = Stemp1 & vbCrLf & Str_Msg158 & ComboBox3.Text

        ' Cell 5 holds the quality and filter settings plus the output extension, which comes from
        ' the Extension field rather than from a control.
        Stemp2 = Str_Quality_Level
        Stemp2 = Stemp2 & vbCrLf & Str_Msg169 & Str_Minterpolate
        Stemp2 = Stemp2 & vbCrLf & Str_Msg170 & Str_Deinterlace
        Stemp2 = Stemp2 & vbCrLf & Str_Msg191 & Str_Letter_box
        Stemp2 = Stemp2 & vbCrLf & Str_Msg192 & Str_Magnification_filter_name
        Stemp2 = Stemp2 & vbCrLf & Str_Msg196 & Str_Rotate
        Stemp2 = Stemp2 & vbCrLf & Str_Msg182 & Extension

        ' Cell 6 holds the audio block. It reuses the bit-rate label Msg156 that also appears in
        ' cell 4, so the two values are told apart only by which cell they are in.
        Stemp3 = Str_Msg167 & ComboBox5.Text
        Stemp3 = Stemp3 & vbCrLf & Str_Msg168 & ComboBox9.Text
        Stemp3 = Stemp3 & vbCrLf & Str_Msg160 & ComboBox13.Text
        Stemp3 = Stemp3 & vbCrLf & Str_Msg156 & ComboBox11.Text
        Stemp3 = Stemp3 & vbCrLf & Str_Msg161 & ComboBox12.Text

        ' The cell indexes 4 to 6 are fixed, and Get_Output_settings reads the same three cells.
        DataGridView1.SelectedRows(0).Cells(4).Value = Stemp1
        DataGridView1.SelectedRows(0).Cells(5).Value = Stemp2
        DataGridView1.SelectedRows(0).Cells(6).Value = Stemp3

        ' Scrolls the grid so the columns just written start at its left edge.
        DataGridView1.FirstDisplayedScrollingColumnIndex = 4
    End Sub

    '   Get output information from job lists
    Private Sub Get_Output_settings()
        Dim Index As Integer
        Dim Str_Msg44 As String
        Dim Str_Msg153 As String
        Dim Str_Msg156 As String
        Dim Str_Msg158 As String
        Dim Str_Msg160 As String
        Dim Str_Msg161 As String
        Dim Str_Msg163 As String
        Dim Str_Msg164 As String
        Dim Str_Msg165 As String
        Dim Str_Msg166 As String
        Dim Str_Msg167 As String
        Dim Str_Msg168 As String
        Dim Str_Msg169 As String
        Dim Str_Msg170 As String
        Dim Str_Msg171 As String
        Dim Str_Msg172 As String
        Dim Str_Msg182 As String
        Dim Str_Msg191 As String
        Dim Str_Msg192 As String
        Dim Str_Msg196 As String

        ' Msg44 marks a value that keeps the source setting. Wherever a parsed value contains it,
        ' the matching option is left empty, so no command-line switch is added.
        Index = Array.IndexOf(Message, "Msg44") '   < Original > 
        If Index <> -1 Then
            Str_Msg44 = Msg_String(Index)
        Else
            Str_Msg44 = "< Original >"
        End If

        Index = Array.IndexOf(Message, "Msg153") '   Frame rate : 
        If Index <> -1 Then
            Str_Msg153 = Msg_String(Index)
        Else
            Str_Msg153 = "Frame rate : "
        End If

        Index = Array.IndexOf(Message, "Msg156") '   Bit rate : 
        If Index <> -1 Then
            Str_Msg156 = Msg_String(Index)
        Else
            Str_Msg156 = "Bit rate : "
        End If

        Index = Array.IndexOf(Message, "Msg158") '   Display aspect ratio : 
        If Index <> -1 Then
            Str_Msg158 = Msg_String(Index)
        Else
            Str_Msg158 = "Display aspect ratio : "
        End If

        Index = Array.IndexOf(Message, "Msg160") '   Channel : 
        If Index <> -1 Then
            Str_Msg160 = Msg_String(Index)
        Else
            Str_Msg160 = "Channel : "
        End If

        Index = Array.IndexOf(Message, "Msg161") '   Sampling rate : 
        If Index <> -1 Then
            Str_Msg161 = Msg_String(Index)
        Else
            Str_Msg161 = "Sampling rate : "
        End If

        Index = Array.IndexOf(Message, "Msg163") '   Video codec name : 
        If Index <> -1 Then
            Str_Msg163 = Msg_String(Index)
        Else
            Str_Msg163 = "Video codec name : "
        End If

        Index = Array.IndexOf(Message, "Msg164") '   Video codec : 
        If Index <> -1 Then
            Str_Msg164 = Msg_String(Index)
        Else
            Str_Msg164 = "Video codec : "
        End If

        Index = Array.IndexOf(Message, "Msg165") '   Quality Level Adjustment : 
        If Index <> -1 Then
            Str_Msg165 = Msg_String(Index)
        Else
            Str_Msg165 = "Quality Level Adjustment : "
        End If

        Index = Array.IndexOf(Message, "Msg166") '   Resolution : 
        If Index <> -1 Then
            Str_Msg166 = Msg_String(Index)
        Else
            Str_Msg166 = "Resolution : "
        End If

        Index = Array.IndexOf(Message, "Msg167") '   Audio codec name : 
        If Index <> -1 Then
            Str_Msg167 = Msg_String(Index)
        Else
            Str_Msg167 = "Audio codec name : "
        End If

        Index = Array.IndexOf(Message, "Msg168") '   Audio codec : 
        If Index <> -1 Then
            Str_Msg168 = Msg_String(Index)
        Else
            Str_Msg168 = "Audio codec : "
        End If

        Index = Array.IndexOf(Message, "Msg169") '   Minterpolate : 
        If Index <> -1 Then
            Str_Msg169 = Msg_String(Index)
        Else
            Str_Msg169 = "Minterpolate : "
        End If

        Index = Array.IndexOf(Message, "Msg170") '   Deinterlace : 
        If Index <> -1 Then
            Str_Msg170 = Msg_String(Index)
        Else
            Str_Msg170 = "Deinterlace : "
        End If

        Index = Array.IndexOf(Message, "Msg171") '   Valid
        If Index <> -1 Then
            Str_Msg171 = Msg_String(Index)
        Else
            Str_Msg171 = "Valid"
        End If

        Index = Array.IndexOf(Message, "Msg172") '   Invalid
        If Index <> -1 Then
            Str_Msg172 = Msg_String(Index)
        Else
            Str_Msg172 = "Invalid"
        End If

        Index = Array.IndexOf(Message, "Msg182") '   Extension : 
        If Index <> -1 Then
            Str_Msg182 = Msg_String(Index)
        Else
            Str_Msg182 = "Extension : "
        End If

        Index = Array.IndexOf(Message, "Msg191") '   Letter box : 
        If Index <> -1 Then
            Str_Msg191 = Msg_String(Index)
        Else
            Str_Msg191 = "Letter box : "
        End If

        Index = Array.IndexOf(Message, "Msg192") '   Magnification Filter : 
        If Index <> -1 Then
            Str_Msg192 = Msg_String(Index)
        Else
            Str_Msg192 = "Magnification Filter : "
        End If

        Index = Array.IndexOf(Message, "Msg196") '   Rotate : 
        If Index <> -1 Then
            Str_Msg196 = Msg_String(Index)
        Else
            Str_Msg196 = "Rotate : "
        End If
        '-------------------------------------------------------------------------------------------
        Dim V_Bitrate_Temp_Str As String = ""
        Dim F_Rate_Temp_Str As String = ""
        Dim A_Bitrate_Temp_Str As String = ""
        Dim Asp_Rate_Temp_Str As String = ""
        Dim Ch_Temp_Str As String = ""
        Dim KHz_Temp_Str As String = ""
        Dim Res_Temp_Str As String = ""

        Dim V_Codec_Name_Temp_Str As String = ""
        Dim V_Codec_Temp_Str As String = ""
        Dim A_Codec_Name_Temp_Str As String = ""
        Dim A_Codec_Temp_Str As String = ""
        Dim MI_Temp_Str As String = ""
        Dim DeInter_Temp_Str As String = ""
        Dim LB_Check_Temp_Str As String = ""
        Dim MF_Temp_Str As String = ""
        Dim Quality_Temp_Str As String = ""
        Dim Rotate_Temp_Str As String = ""
        Dim Ex_Temp_Str As String = ""
        Dim Selements() As String

        ' Needs a selected row. The cell text is split into lines, and each line goes to a
        ' variable by the first label in the chain that it contains. A line that matches no label
        ' is ignored, and a label that is absent from the cell leaves its variable empty.
        Selements = DataGridView1.SelectedRows(0).Cells(4).Value.Split(vbCrLf)
        For Each El As String In Selements
            ' Stripping CR and LF from each piece keeps stray line-break characters left by the
            ' split out of the values, and so out of the exact comparisons below.
            El = El.Replace(vbCr, "").Replace(vbLf, "")
            If El.IndexOf(Str_Msg163) <> -1 Then
                ' Removing the label leaves only the value, so "Video codec name : VP9" becomes
                ' "VP9".
                V_Codec_Name_Temp_Str = El.Replace(Str_Msg163, "") 'Video codec name : XXXXXXXXXXXXXXXX
            ElseIf El.IndexOf(Str_Msg164) <> -1 Then
                V_Codec_Temp_Str = El.Replace(Str_Msg164, "") 'Video codec : XXXXXXXXXX
            ElseIf El.IndexOf(Str_Msg156) <> -1 Then
                V_Bitrate_Temp_Str = El.Replace(Str_Msg156, "")  'Bit rate : XXXXXXX
            ElseIf El.IndexOf(Str_Msg153) <> -1 Then
                F_Rate_Temp_Str = El.Replace(Str_Msg153, "") 'Frame rate : XXXX
            ElseIf El.IndexOf(Str_Msg158) <> -1 Then
                Asp_Rate_Temp_Str = El.Replace(Str_Msg158, "") 'Display aspect ratio : X:Y
            ElseIf El.IndexOf(Str_Msg166) <> -1 Then
                Res_Temp_Str = El.Replace(Str_Msg166, "") 'Resolution : XXXXX
            End If
        Next

        ' Cell 5 is parsed the same way, with the rotate label tested last in the chain.
        Selements = DataGridView1.SelectedRows(0).Cells(5).Value.Split(vbCrLf)
        For Each El As String In Selements
            El = El.Replace(vbCr, "").Replace(vbLf, "")
            If El.IndexOf(Str_Msg165) <> -1 Then
                Quality_Temp_Str = El.Replace(Str_Msg165, "")
            ElseIf El.IndexOf(Str_Msg169) <> -1 Then
                MI_Temp_Str = El.Replace(Str_Msg169, "")
            ElseIf El.IndexOf(Str_Msg170) <> -1 Then
                DeInter_Temp_Str = El.Replace(Str_Msg170, "")
            ElseIf El.IndexOf(Str_Msg191) <> -1 Then
                LB_Check_Temp_Str = El.Replace(Str_Msg191, "")
            ElseIf El.IndexOf(Str_Msg192) <> -1 Then
                MF_Temp_Str = El.Replace(Str_Msg192, "")
            ElseIf El.IndexOf(Str_Msg182) <> -1 Then
                Ex_Temp_Str = El.Replace(Str_Msg182, "")
            ElseIf El.IndexOf(Str_Msg196) <> -1 Then
                Rotate_Temp_Str = El.Replace(Str_Msg196, "")
            End If
        Next

        ' Cell 6 is parsed the same way; here the bit-rate label gives the audio bit rate.
        Selements = DataGridView1.SelectedRows(0).Cells(6).Value.Split(vbCrLf)
        For Each El As String In Selements
            El = El.Replace(vbCr, "").Replace(vbLf, "")
            If El.IndexOf(Str_Msg167) <> -1 Then
                A_Codec_Name_Temp_Str = El.Replace(Str_Msg167, "")
            ElseIf El.IndexOf(Str_Msg168) <> -1 Then
                A_Codec_Temp_Str = El.Replace(Str_Msg168, "")
            ElseIf El.IndexOf(Str_Msg161) <> -1 Then
                KHz_Temp_Str = El.Replace(Str_Msg161, "")
            ElseIf El.IndexOf(Str_Msg156) <> -1 Then
                A_Bitrate_Temp_Str = El.Replace(Str_Msg156, "")
            ElseIf El.IndexOf(Str_Msg160) <> -1 Then
                Ch_Temp_Str = El.Replace(Str_Msg160, "")
            End If
        Next

        ' The codec names stay plain text for the Select Case below, while the codec values are
        ' prefixed directly to become the -c:v and -c:a options.
        Video_codec_name = V_Codec_Name_Temp_Str
        Audio_codec_name = A_Codec_Name_Temp_Str
        Video_codec = "-c:v " & V_Codec_Temp_Str
        Audio_codec = "-c:a " & A_Codec_Temp_Str

        ' If the quality value has no off word, quality mode is used, and the switch depends on
        ' the codec name. A value of 23 gives "-crf 23" for "H.264 (MPEG-4 AVC)", "-qscale:v 23"
        ' for "Xvid" and "-q:v 23" for any name not listed. Quality mode always clears
        ' Video_Bit_rate.
        Index = Quality_Temp_Str.IndexOf(Str_Msg172)
        If Index = -1 Then
            Select Case Video_codec_name
                Case "AV1 (AOMedia Video 1)"
                    Quality = "-crf " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -crf XX
                Case "H.264 (MPEG-4 AVC)"
                    Quality = "-crf " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -crf XX
                Case "H.265 (MPEG-H HEVC)"
                    Quality = "-crf " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -crf XX
                Case "H.266 VVC (Versatile Video Coding)"
                    Quality = "-crf " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -crf XX
                Case "VP9"
                    Quality = "-crf " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -crf XX
                Case "Xvid"
                    Quality = "-qscale:v " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -qscale:v XX
                Case Else
                    Quality = "-q:v " & Quality_Temp_Str.Replace(Str_Msg165, "") '  -q:v XX
            End Select
            Video_Bit_rate = ""
        Else
            ' With quality off, the bit-rate line decides the outcome. The keep-source marker
            ' leaves both options empty; otherwise a value such as 2500 becomes "-b:v 2500k".
            Index = V_Bitrate_Temp_Str.IndexOf(Str_Msg44)
            If Index <> -1 Then
                Quality = ""
                Video_Bit_rate = ""
            Else
                Quality = ""
                Video_Bit_rate = "-b:v " & V_Bitrate_Temp_Str.Replace(Str_Msg156, "") & "k" '  -b:v xxxxk
            End If
        End If

        ' Deinterlacing needs the value to equal the on word exactly; anything else, including an
        ' empty value, gives no filter.
        If DeInter_Temp_Str = Str_Msg171 Then
            Deinterlace = "-vf " & Quote & "yadif=0:-1" & Quote  '-vf "yadif=0:-1"
        Else
            Deinterlace = ""
        End If

        ' The resolution value must hold exactly one "(" so that the split gives two parts, and
        ' the bracketed part without ")" becomes the -s argument. For example, "HD (1920x1080)"
        ' gives "-s 1920x1080", Resolution_W 1920 and Resolution_H 1080. Without an "x", width and
        ' height are cleared, which later rules out the letter box.
        Index = Res_Temp_Str.IndexOf(Str_Msg44)
        If Index <> -1 Then
            Resolution = ""
        Else
            Dim tempSelements1() As String = Res_Temp_Str.Split("(")
            If tempSelements1.Count = 2 Then
                tempSelements1(1) = tempSelements1(1).Replace(")", "") 'XXXXpixel
                Resolution = "-s " & tempSelements1(1) '-s XXXXpixel

                If tempSelements1(1).IndexOf("x"c) > -1 Then 'HORIZONTAL x VERTICAL exists?"
                    Dim tempSelements2() As String = tempSelements1(1).Split("x"c)
                    Resolution_W = tempSelements2(0)
                    Resolution_H = tempSelements2(1)
                Else
                    Resolution_W = ""
                    Resolution_H = ""
                End If
            Else
                Resolution = ""
                Resolution_W = ""
                Resolution_H = ""
            End If
        End If

        ' Frame_minterpolate records the choice as the string "Minterpolate;True" or
        ' "Minterpolate;False". A kept-source frame rate always gives False and no rate option.
        ' Otherwise, for a value of 30, interpolation gives "-vf minterpolate=30" and no
        ' interpolation gives "-filter:v fps=30".
        Index = F_Rate_Temp_Str.IndexOf(Str_Msg44)
        If Index <> -1 Then
            Frame_minterpolate = "Minterpolate;False"
            Frame_rate = ""
        Else
            If MI_Temp_Str = Str_Msg171 Then
                Frame_minterpolate = "Minterpolate;True"
                Frame_rate = "-vf minterpolate=" & F_Rate_Temp_Str.Replace(Str_Msg153, "") '-vf minterpolate=XX.XXXX
            Else
                Frame_minterpolate = "Minterpolate;False"
                Frame_rate = "-filter:v fps=" & F_Rate_Temp_Str.Replace(Str_Msg153, "") '-filter:v fps=XX.XXXX
            End If
        End If

        ' The extension is written back to the shared Extension field, the same field
        ' Output_settings_change puts into cell 5.
        Extension = Ex_Temp_Str.Replace(Str_Msg153, "")

        ' The aspect ratio passes through as text, so "16:9" gives "-aspect 16:9"; it must not be
        ' empty for the letter box below.
        Index = Asp_Rate_Temp_Str.IndexOf(Str_Msg44)
        If Index <> -1 Then
            Aspect_rate = ""
        Else
            Aspect_rate = "-aspect " & Asp_Rate_Temp_Str.Replace(Str_Msg158, "") '-aspect X:Y
        End If

        Index = Ch_Temp_Str.IndexOf(Str_Msg44)
        If Index <> -1 Then
            Channel = ""
        Else
            ' Only the exact texts "2 channels" and "1 channel" map to -ac. Any other channel text
            ' gives no option, and so does the keep-source marker.
            If Ch_Temp_Str.Replace(Str_Msg160, "") = "2 channels" Then
                Channel = "-ac 2" '-ac 2
            ElseIf Ch_Temp_Str.Replace(Str_Msg160, "") = "1 channel" Then
                Channel = "-ac 1" '-ac 1
            Else
                Channel = ""
            End If
        End If

        Index = A_Bitrate_Temp_Str.IndexOf(Str_Msg44)
        If Index <> -1 Then
            Audio_Bit_rate = ""
        Else
            ' A value of "0" counts as unset, as it does for the sampling rate below. Otherwise
            ' 128 becomes "-b:a 128k", and a sampling rate of 48000 becomes "-ar 48000".
            If A_Bitrate_Temp_Str.Replace(Str_Msg156, "") = "0" Then
                Audio_Bit_rate = ""
            Else
                Audio_Bit_rate = "-b:a " & A_Bitrate_Temp_Str.Replace(Str_Msg156, "") & "k" '-b:a XXXk
            End If
        End If

        Index = KHz_Temp_Str.IndexOf(Str_Msg44)
        If Index <> -1 Then
            Sampling_rate = ""
        Else
            If KHz_Temp_Str.Replace(Str_Msg161, "") = "0" Then
                Sampling_rate = ""
            Else
                Sampling_rate = "-ar " & KHz_Temp_Str.Replace(Str_Msg161, "") '-ar XXXXX
            End If
        End If

        ' The letter box needs the on word and non-empty aspect, resolution, width and height. It
        ' then replaces the -s value in Resolution with one -vf chain: deinterlace, scale to the
        ' display aspect with even sizes, set square pixels, fit inside the target while keeping
        ' aspect, then pad with black to the target size, centred, and force yuv420p. For example,
        ' a 1440x1080 picture padded to 1920x1080 gets x=(1920-1440)/2=240.
        If LB_Check_Temp_Str = Str_Msg171 And Aspect_rate <> "" And Resolution <> "" And Resolution_W <> "" And Resolution_H <> "" Then
            Letter_box = "True"
            Resolution = "-vf " & Quote & "yadif=deint=interlaced, scale=w=trunc(ih*dar/2)*2:h=trunc(ih/2)*2, setsar=1/1, scale=w=" & Resolution_W & ":h=" & Resolution_H & ":force_original_aspect_ratio=1, pad=w=" & Resolution_W & ":h=" & Resolution_H & ":x=(ow-iw)/2:y=(oh-ih)/2:color=#000000" & Quote & " -pix_fmt yuv420p"
        Else
            Letter_box = "False"
        End If

        ' The filter name is kept as the radio-button text that Output_settings_change wrote.
        Magnification_filter_name = MF_Temp_Str

        ' A rotate value that contains the off word gives no rotation. Otherwise the text between
        ' "(" and the last character is read. With the fallback text, "Valid (90)" has "(" at
        ' index 6 and length 10, so Substring(7, 2) gives "90" and "-vf transpose=1". An angle of
        ' 180 gives hflip,vflip and 270 gives transpose=2. A value without "(" leaves Rotate at
        ' its previous value.
        Index = Rotate_Temp_Str.IndexOf(Str_Msg172)
        If Index <> -1 Then
            Rotate = ""
        Else
            Index = Rotate_Temp_Str.IndexOf("(")
            If Index <> -1 Then
                If Rotate_Temp_Str.Substring(Index + 1, Rotate_Temp_Str.Length - Index - 2) = "90" Then '-vf transpose=1 (clockwise 90)
                    Rotate = "-vf transpose=1"
                ElseIf Rotate_Temp_Str.Substring(Index + 1, Rotate_Temp_Str.Length - Index - 2) = "180" Then '-vf hflip,vflip
                    Rotate = "-vf hflip,vflip"
                ElseIf Rotate_Temp_Str.Substring(Index + 1, Rotate_Temp_Str.Length - Index - 2) = "270" Then '-vf transpose=2 (counterclockwise 90)
                    Rotate = "-vf transpose=2"
                Else
                    Rotate = ""
                End If
            End If
        End If

    End Sub

    '   Sort in order of medium
    Private Sub ComboBox_Sort(ByVal Combo As Object, ByVal Items_Count As Integer, ByVal Selected_Text As String)
        ' Rebuilds the items of Combo in ascending numeric order, then reselects Selected_Text.
        ' Combo is typed Object, so Items, FindStringExact and Selectedindex are bound at run
        ' time. Items_Count sizes the work array and must be at least the number of numeric items
        ' in Combo.
        Dim Index As Integer
        Dim Str_Msg44 As String
        Dim S_a As String
        Dim Num_a As Double
        Dim Num_b As Double


        Index = Array.IndexOf(Message, "Msg44") '   < Original > 
        If Index <> -1 Then
            Str_Msg44 = Msg_String(Index)
        Else
            Str_Msg44 = "< Original >"
        End If

        Dim i As Integer = -1
        Dim S_Values(Items_Count - 1) As String

        ' Items with the keep-source marker keep it after their number. Items whose remaining text
        ' does not parse as a Double are dropped from the list.
        For Each Val As Object In Combo.Items
            S_a = Val
            If S_a.IndexOf(Str_Msg44) <> -1 Then
                S_a = S_a.Replace(Str_Msg44, "")
                If Double.TryParse(S_a, Num_a) Then
                    i += 1
                    ' Zero padding to 12 digits makes the string sort follow numeric order.
                    ' Example: "000000000800" sorts before "000000001200". Fractions are kept,
                    ' so 29.97 becomes "000000000029.97" and still sorts before 30.
                    S_Values(i) = Num_a.ToString("000000000000.##########") & " " & Str_Msg44
                End If
            Else
                If Double.TryParse(S_a, Num_b) Then
                    i += 1
                    S_Values(i) = Num_b.ToString("000000000000.##########")
                End If
            End If
        Next
        ' Unused array slots stay Nothing and sort ahead of the padded strings; the loop below
        ' skips them.
        Array.Sort(S_Values) 'Sort ASC
        Combo.Items.Clear()
        For Each S_Val As String In S_Values
            If S_Val <> Nothing Then
                If S_Val.IndexOf(Str_Msg44) <> -1 Then
                    S_Val = S_Val.Replace(Str_Msg44, "")
                    If Double.TryParse(S_Val, Num_a) Then
                        ' Parsing back to Double removes the padding, so "000000000029.97" returns
                        ' as 29.97. Marked items are added again with two spaces before the
                        ' marker.
                        Combo.Items.Add((Num_a.ToString()) & Space(2) & Str_Msg44)
                    End If
                Else
                    If Double.TryParse(S_Val, Num_b) Then
                        Combo.Items.Add((Num_b.ToString()))
                    End If
                End If
            End If
        Next

        ' The earlier selection is restored only if its text exactly matches a rebuilt item;
        ' otherwise the first item is chosen.
        Index = Combo.FindStringExact(Selected_Text)
        If Index <> -1 Then
            Combo.Selectedindex = Index
        Else
            Combo.Selectedindex = 0
        End If

    End Sub

    '   Setting of each control (making it possible to operate)
    Private Sub Control_switch1()
        ' Enables the three tabs and most tool items, and disables ToolStripButton6,
        ' ToolStripButton7, ToolStripMenuItem10 and ToolStripMenuItem29, largely the reverse of
        ' Control_switch2. ToolStripMenuItem21 is enabled only when VersionText is not empty.
        TabPage1.Enabled = True
        TabPage2.Enabled = True
        TabPage3.Enabled = True
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = True
        ToolStripButton4.Enabled = True
        ToolStripButton5.Enabled = True
        ToolStripButton6.Enabled = False
        ToolStripButton7.Enabled = False
        ToolStripButton9.Enabled = True
        ToolStripMenuItem2.Enabled = True
        ToolStripMenuItem3.Enabled = True
        ToolStripMenuItem5.Enabled = True
        ToolStripMenuItem8.Enabled = True
        ToolStripMenuItem9.Enabled = True
        ToolStripMenuItem10.Enabled = False
        ToolStripMenuItem11.Enabled = True
        ToolStripMenuItem13.Enabled = True
        ToolStripMenuItem18.Enabled = True
        ToolStripMenuItem20.Enabled = True
        If VersionText <> "" Then ToolStripMenuItem21.Enabled = True
        ToolStripMenuItem23.Enabled = True
        ToolStripMenuItem24.Enabled = True
        ToolStripMenuItem25.Enabled = True
        ToolStripMenuItem26.Enabled = True
        ToolStripMenuItem27.Enabled = True
        ToolStripMenuItem28.Enabled = True
        ToolStripMenuItem29.Enabled = False
        ' ToolStripButton10, ToolStripMenuItem12 and ToolStripMenuItem14 are turned on only when
        ' Output_settings_copy_num is not -1; otherwise they keep their current state, which
        ' Control_switch2 leaves disabled.
        If Output_settings_copy_num <> -1 Then
            ToolStripButton10.Enabled = True
            ToolStripMenuItem12.Enabled = True
            ToolStripMenuItem14.Enabled = True
        End If
    End Sub

    '   Setting of each control (disable to operate)
    Private Sub Control_switch2()
        ' Disables the tabs and most tool items, and enables ToolStripButton6, ToolStripMenuItem10
        ' and ToolStripMenuItem29. ToolStripMenuItem8 stays enabled in both states, and
        ' ToolStripButton7 stays disabled in both. ToolStripButton10, ToolStripMenuItem12 and
        ' ToolStripMenuItem14 are disabled here in every case, unlike the conditional enable in
        ' Control_switch1.
        TabPage1.Enabled = False
        TabPage2.Enabled = False
        TabPage3.Enabled = False
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        ToolStripButton3.Enabled = False
        ToolStripButton4.Enabled = False
        ToolStripButton5.Enabled = False
        ToolStripButton6.Enabled = True
        ToolStripButton7.Enabled = False
        ToolStripButton9.Enabled = False
        ToolStripButton10.Enabled = False
        ToolStripMenuItem2.Enabled = False
        ToolStripMenuItem3.Enabled = False
        ToolStripMenuItem5.Enabled = False
        ToolStripMenuItem8.Enabled = True
        ToolStripMenuItem9.Enabled = False
        ToolStripMenuItem10.Enabled = True
        ToolStripMenuItem11.Enabled = False
        ToolStripMenuItem12.Enabled = False
        ToolStripMenuItem13.Enabled = False
        ToolStripMenuItem14.Enabled = False
        ToolStripMenuItem18.Enabled = False
        ToolStripMenuItem20.Enabled = False
        ToolStripMenuItem21.Enabled = False
        ToolStripMenuItem23.Enabled = False
        ToolStripMenuItem24.Enabled = False
        ToolStripMenuItem25.Enabled = False
        ToolStripMenuItem26.Enabled = False
        ToolStripMenuItem27.Enabled = False
        ToolStripMenuItem28.Enabled = False
        ToolStripMenuItem29.Enabled = True
    End Sub

#End Region

End Class
