' Loads media files into a grid and fills in their thumbnails. Set_MediaFile runs MediaInfo on one
' file and parses its text report into general, video and audio details. It then appends a grid
' row with those details, the current output settings, the path in column 7 and a thumbnail state
' in column 8. The worker's progress handler receives a row index, picks a seek offset from the
' video duration, has ffmpeg write a frame 100 pixels high into the temp folder, and shows the
' decoded image in column 0. Column 8 ties the two steps together: "" marks a row waiting for a
' thumbnail, "#" one that was attempted, and "*" one that is finished or skipped.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised by one for a missing file, for each removed row whose path matches, and for a report
    ''' without a video format; each case also adds a line to RichTextBox1.
    ''' </summary>
    Private InpErr As Integer
    Private Quality As String
    Private Resolution As String
    Private Channel As String
    Private Deinterlace As String

    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ListView1 As ListView
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents CheckBox6 As CheckBox

    ''' <summary>
    ''' Handles one grid row per progress report, using ProgressPercentage as the row index rather
    ''' than as a percentage. Only rows whose column 8 is still "" are processed. Rows in any other
    ''' state are just scrolled into view.
    ''' </summary>
    Private Sub BackgroundWorker2_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        Dim n As Integer = e.ProgressPercentage

        ' Column 8 is "" only for rows that Set_MediaFile left waiting for a thumbnail.
        If DataGridView1.Rows(n).Cells(8).Value = "" Then
            If DataGridView1.Rows(n).Cells(7).Value = "" Then
                ' A row with no path or a vanished file is marked done, so it is never retried and
                ' keeps its placeholder image.
                DataGridView1.Rows(n).Cells(8).Value = "*"
                Exit Sub
            Else
                If File.Exists(DataGridView1.Rows(n).Cells(7).Value) = False Then
                    DataGridView1.Rows(n).Cells(8).Value = "*"
                    Exit Sub
                End If

                ' The wait cursor is set only after both early exits, so neither exit leaves it
                ' showing; every later path reaches the reset at the end.
                Cursor = Cursors.WaitCursor

                Dim ThumbFile As String
                Dim PngPath As String = TempFolder + Path.DirectorySeparatorChar
                ' This one-minute offset is the default. It is kept when MediaInfo prints nothing
                ' parseable, for example for a file without a video track.
                Dim Start_Time As String = "-ss 00:01:00.000"
                Dim Duration As String = "-t 1 -f mjpeg"
                ' In ffmpeg's scale filter, -1 for the width keeps the aspect ratio while the
                ' height is fixed at 100.
                Dim Size As String = "-vf " & Quote & "scale=-1:100" & Quote
                Dim sec As Double
                Dim Tmp As String


                ' Thumbnails are named after the source file name and a hash of its full path, so
                ' two sources with the same name in different folders keep their own thumbnails.
                ThumbFile = PngPath & Path.GetFileNameWithoutExtension(DataGridView1.Rows(n).Cells(7).Value) & "_" & DataGridView1.Rows(n).Cells(7).Value.GetHashCode().ToString("X8") & ".PNG"

                Using p As Process = New Process()
                    p.StartInfo.FileName = MediaInfo
                    ' The --Output template makes MediaInfo print only the duration of the video
                    ' track, not the full report that Set_MediaFile reads.
                    p.StartInfo.Arguments = String.Format(" --Output={0}Video;%Duration%{0} {0}{1}{0}", Quote, DataGridView1.Rows(n).Cells(7).Value)
                    p.StartInfo.RedirectStandardOutput = True
                    p.StartInfo.CreateNoWindow = True
                    p.StartInfo.UseShellExecute = False
                    p.Start()

                    ' The whole output is read before the Using block ends, so Tmp holds the
                    ' complete duration text.
                    Tmp = p.StandardOutput.ReadToEnd()
                    p.Dispose()
                End Using

                ' The seek offset grows with the reported duration. For example, 5000 gives 1
                ' second, 50000 gives 10 seconds and 200000 or more gives 1 minute. A value of 500
                ' gives 0.1 second, and 5 gives 0.001 second. Values exactly on a limit, such as
                ' 1000 or 10000, match no middle branch and take the final Else.
                If Double.TryParse(Tmp, sec) = True Then
                    If sec >= 100000 Then
                        Start_Time = "-ss 00:01:00.000"
                    ElseIf sec < 100000 And sec > 10000 Then
                        Start_Time = "-ss 00:00:10.000"
                    ElseIf sec < 10000 And sec > 1000 Then
                        Start_Time = "-ss 00:00:01.000"
                    ElseIf sec < 999 And sec > 100 Then
                        Start_Time = "-ss 00:00:00.100"
                    ElseIf sec < 99 And sec > 10 Then
                        Start_Time = "-ss 00:00:00.010"
                    Else
                        Start_Time = "-ss 00:00:00.001"
                    End If
                End If


                ' Marked before ffmpeg runs. If no usable thumbnail appears, the row stays "#" and
                ' later progress reports for it only scroll to it.
                DataGridView1.Rows(n).Cells(8).Value = "#"

                ' An existing thumbnail with the same name is reused, and ffmpeg is not run again.
                If File.Exists(ThumbFile) = False Then
                    If File.Exists(DataGridView1.Rows(n).Cells(7).Value) = True Then
                        Using p2 As Process = New Process()
                            p2.StartInfo.FileName = ffmpeg
                            p2.StartInfo.RedirectStandardInput = False
                            p2.StartInfo.RedirectStandardOutput = True
                            p2.StartInfo.RedirectStandardError = True
                            p2.StartInfo.CreateNoWindow = True
                            p2.StartInfo.UseShellExecute = False
                            ' Builds the arguments -ss offset -i "source" -t 1 -f mjpeg -vf
                            ' "scale=-1:100" "thumb". Because -ss comes before -i, ffmpeg seeks in
                            ' the input before decoding.
                            p2.StartInfo.Arguments = String.Format("{3} -i {0}{1}{0} {4} {5} {0}{2}{0}",
                      Quote, DataGridView1.Rows(n).Cells(7).Value, ThumbFile, Start_Time, Duration, Size)
                            p2.Start()
                            ' Both redirected streams are drained asynchronously, so ffmpeg cannot
                            ' stall on a full pipe while WaitForExit is waiting.
                            p2.BeginOutputReadLine()
                            p2.BeginErrorReadLine()
                            ' ProgressChanged runs on the UI thread, so the form does not respond
                            ' until ffmpeg exits.
                            p2.WaitForExit()
                            p2.Dispose()
                            p2.Close()
                        End Using
                    End If
                End If

                If File.Exists(ThumbFile) = True Then
                    Dim png As Image

                    Using fs As FileStream = New FileStream(ThumbFile, FileMode.Open, FileAccess.Read)

                        ' A zero-length file leaves the placeholder image in column 0 and the state
                        ' at "#". The image is copied, because one read from a stream needs that
                        ' stream open as long as it lives, and the stream closes at End Using.
                        If fs.Length > 0 Then
                            Using Decoded As Image = Image.FromStream(fs)
                                png = New Bitmap(Decoded)
                            End Using
                            ' The copied bitmap replaces the placeholder image in column 0, and
                            ' the row is then marked finished.
                            DataGridView1.Rows(n).Cells(0).Value = png
                            DataGridView1.Rows(n).Cells(8).Value = "*"
                        End If
                    End Using
                End If
            End If
        End If

        ' Scrolls to the row just handled so the user can see the progress. This runs for every
        ' row that passed the early exits, whatever state it was in.
        DataGridView1.FirstDisplayedScrollingRowIndex = n

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs once the worker ends. With rows present, it selects the first row, previews its column
    ''' 0 image and puts the grid in its loaded state; with no rows, it switches to the empty state.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If DataGridView1.Rows.Count > 0 Then
            DataGridView1.Rows(0).Selected = True
            ' The preview shows row 0's thumbnail, or the placeholder if that row got none.
            PictureBox1.Image = DataGridView1.SelectedRows(0).Cells(0).Value
            Control_switch1()

            DataGridView1.FirstDisplayedScrollingRowIndex = 0
            ' Scrolls horizontally so column 4, the output-settings text, is the first one shown.
            DataGridView1.FirstDisplayedScrollingColumnIndex = 4
            DataGridView1.Focus()
        Else
            Control_switch4()

        End If

    End Sub

    ''' <summary>
    ''' Adds a ListView1 item with text in the first column and value as its subitem. The group is
    ''' looked up by its key g; a key not in the collection leaves the item without a group.
    ''' </summary>
    Private Sub AddNewLVItem(ByVal text As String, ByVal value As String, ByVal g As String)
        Dim lvItem As New ListViewItem

        lvItem.Text = text
        lvItem.SubItems.Add(value)
        lvItem.Group = ListView1.Groups(g)
        ListView1.Items.Add(lvItem)
    End Sub

#Region "MediaInfo"
    ''' <summary>
    ''' Loads localized labels, then validates File_Path. A missing file is logged, and any existing
    ''' rows with the same path are removed and logged. MediaInfo's text report is then parsed, and
    ''' a grid row is appended only if a video format was found.
    ''' </summary>
    Private Sub Set_MediaFile(File_Path As String)
        Dim m As Integer
        Dim NotFound_String As String
        Dim Failed_File_Load As String
        Dim Failed_Another_Load As String
        Dim Corrupt_File As String
        Dim name_String As String
        Dim Format_String As String
        Dim File_Size_String As String
        Dim Duration_String As String
        Dim Frame_Rate_String As String
        Dim Writing_Application_String As String
        Dim Video_Format_String As String
        Dim Bit_Rate_String As String
        Dim Width_Height_String As String
        Dim Resolution_String As String
        Dim Display_Ratio_String As String
        Dim Msg44_String As String
        Dim Audio_Format_String As String
        Dim Audio_Channel_String As String
        Dim Audio_Sampling_Rate_String As String
        Dim Audio_Compression_Mode_String As String
        Dim VCodec_Name_String As String
        Dim VCodec_String As String
        Dim Quality_String As String
        Dim ACodec_Name_String As String
        Dim ACodec_String As String
        Dim Minterpolate_String As String
        Dim Deinterlace_String As String
        Dim Valid_String As String
        Dim Invalid_String As String
        Dim Letter_Box_String As String
        Dim Video_MagFilter_String As String
        Dim Tmp As String
        Dim Tmp2 As String
        Dim Image_IMG As Image
        Dim Values() As String
        Dim Value_Format As String
        Dim Value_File_Size As String
        Dim Value_Duration As String
        Dim Value_Frame_Rate As String
        Dim Value_Writing_Application As String
        Dim Value_Format_Parent As String
        Dim Value_Playback_Duration As String
        Dim Value_Bit_Rate As String
        Dim Value_Display_Ratio As String
        Dim Value_Width As String
        Dim Value_Valid_Width As Integer
        Dim Value_Valid_Height As String
        Dim Value_Valid_Height_num As Integer
        Dim Value_Video_Frame_Rate As String
        Dim Value_Audio_Format As String
        Dim Value_Audio_Bit_Rate As String
        Dim Value_Audio_Channel As String
        Dim Value_Audio_Sampling_Rate As String
        Dim Value_Audio_Frame_Rate As String
        Dim Value_Audio_Compression_Mode As String
        Dim Grid_Ctrl As DataGridViewRow
        Dim CurrentSubItem2 As String
        Dim File_Name As String

        ' Both steps run on every call, even when the file is later rejected.
        Output_settings_change_flg = True
        If CheckBox7.Checked = True Then
            CheckBox7.Checked = False
        End If

        ' Message holds the message keys and Msg_String the texts at the same indexes. IndexOf
        ' returns -1 for a key that is not loaded, and the English text is then used. Every block
        ' down to Msg192 follows this pattern.
        m = Array.IndexOf(Message, "Msg44")
        If m = -1 Then
            Msg44_String = "< Original >"
        Else
            Msg44_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg64")
        If m = -1 Then
            NotFound_String = "File not found ..."
        Else
            NotFound_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg65")
        If m = -1 Then
            Failed_File_Load = "Reload ..."
        Else
            Failed_File_Load = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg66")
        If m = -1 Then
            Failed_Another_Load = "Loaded files : "
        Else
            Failed_Another_Load = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg67")
        If m = -1 Then
            Corrupt_File = "Corrupt or unsupported file..."
        Else
            Corrupt_File = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg149")
        If m = -1 Then
            name_String = "File Name : "
        Else
            name_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg150")
        If m = -1 Then
            Format_String = "Format : "
        Else
            Format_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg151")
        If m = -1 Then
            File_Size_String = "File size : "
        Else
            File_Size_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg152")
        If m = -1 Then
            Duration_String = "Duration : "
        Else
            Duration_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg153")
        If m = -1 Then
            Frame_Rate_String = "Frame rate : "
        Else
            Frame_Rate_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg154")
        If m = -1 Then
            Writing_Application_String = "Writing application : "
        Else
            Writing_Application_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg155")
        If m = -1 Then
            Video_Format_String = "Video Format : "
        Else
            Video_Format_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg156")
        If m = -1 Then
            Bit_Rate_String = "Bit rate : "
        Else
            Bit_Rate_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg157")
        If m = -1 Then
            Width_Height_String = "Width x Height : "
        Else
            Width_Height_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg158")
        If m = -1 Then
            Display_Ratio_String = "Display aspect ratio : "
        Else
            Display_Ratio_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg159")
        If m = -1 Then
            Audio_Format_String = "Audio Format : "
        Else
            Audio_Format_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg160")
        If m = -1 Then
            Audio_Channel_String = "Channel : "
        Else
            Audio_Channel_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg161")
        If m = -1 Then
            Audio_Sampling_Rate_String = "Sampling rate : "
        Else
            Audio_Sampling_Rate_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg162")
        If m = -1 Then
            Audio_Compression_Mode_String = "Compression mode : "
        Else
            Audio_Compression_Mode_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg163")
        If m = -1 Then
            VCodec_Name_String = "Video codec name : "
        Else
            VCodec_Name_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg164")
        If m = -1 Then
            VCodec_String = "Video codec : "
        Else
            VCodec_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg165")
        If m = -1 Then
            Quality_String = "Quality Level Adjustment : "
        Else
            Quality_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg166")
        If m = -1 Then
            Resolution_String = "Resolution : "
        Else
            Resolution_String = Msg_String(m)
        End If
        m = Array.IndexOf(Message, "Msg167")
        If m = -1 Then
            ACodec_Name_String = "Audio codec name : "
        Else
            ACodec_Name_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg168")
        If m = -1 Then
            ACodec_String = "Audio codec : "
        Else
            ACodec_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg169")
        If m = -1 Then
            Minterpolate_String = "Minterpolate : "
        Else
            Minterpolate_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg170")
        If m = -1 Then
            Deinterlace_String = "Deinterlace : "
        Else
            Deinterlace_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg171")
        If m = -1 Then
            Valid_String = "Valid"
        Else
            Valid_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg172")
        If m = -1 Then
            Invalid_String = "Invalid"
        Else
            Invalid_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg191")
        If m = -1 Then
            Letter_Box_String = "Letter box : "
        Else
            Letter_Box_String = Msg_String(m)
        End If

        m = Array.IndexOf(Message, "Msg192")
        If m = -1 Then
            Video_MagFilter_String = "Magnification Filter : "
        Else
            Video_MagFilter_String = Msg_String(m)
        End If

        If File.Exists(File_Path) = False Then
            ' A line break is added only when the log already has text, so entries sit one per
            ' line with no leading blank line.
            If (RichTextBox1.TextLength <> 0) Then
                RichTextBox1.Text = RichTextBox1.Text + vbCrLf
            End If
            InpErr += 1
            RichTextBox1.Text = RichTextBox1.Text + NotFound_String + name_String + File_Path
        Else

            ' Any rows already holding this path are removed and logged, so the file appears at
            ' most once. Its new row goes to the end of the grid.
            For Each Grid_Ctrl In DataGridView1.Rows
                If Grid_Ctrl.Cells(7).Value = File_Path Then
                    If (RichTextBox1.TextLength <> 0) Then
                        RichTextBox1.Text = RichTextBox1.Text + vbCrLf
                    End If
                    InpErr += 1
                    RichTextBox1.Text = RichTextBox1.Text + Failed_File_Load + Failed_Another_Load + File_Path
                    DataGridView1.Rows.RemoveAt(Grid_Ctrl.Index)
                End If
            Next Grid_Ctrl

            Dim lines As String = ""
            Using p As Process = New Process()
                p.StartInfo.FileName = MediaInfo
                p.StartInfo.RedirectStandardOutput = True
                p.StartInfo.CreateNoWindow = True
                p.StartInfo.UseShellExecute = False
                ' Without an --Output template, MediaInfo prints its full report of "Key : Value"
                ' lines grouped under section headings.
                p.StartInfo.Arguments = String.Format(" {0}{1}{0}", Quote, File_Path)
                p.Start()

                lines = p.StandardOutput.ReadToEnd()
                p.Dispose()
            End Using


            ' Valid File Check 
            If lines = Nothing Or lines = "" Then
                If (RichTextBox1.TextLength <> 0) Then
                    RichTextBox1.Text = RichTextBox1.Text + vbCrLf
                End If
                RichTextBox1.Text = RichTextBox1.Text + Corrupt_File + name_String + File_Path
            Else

                ' Image_IMG gets the placeholder image, but nothing below reads it.
                Image_IMG = ImageList1.Images(0)
                ' Lines are split on LF only. A trailing CR stays on each line and is removed
                ' later by Trim.
                Values = lines.Split(vbLf)

                ' Every field starts as "N/A", which is the text shown for any field the report
                ' lacks.
                Value_Format = "N/A"
                Value_File_Size = "N/A"
                Value_Duration = "N/A"
                Value_Frame_Rate = "N/A"
                Value_Writing_Application = "N/A"
                Value_Format_Parent = "N/A"
                Value_Playback_Duration = "N/A"
                Value_Bit_Rate = "N/A"
                Value_Width = "N/A"
                Value_Valid_Width = 0
                Value_Valid_Height = "N/A"
                Value_Valid_Height_num = 0
                Value_Display_Ratio = "N/A"
                Value_Video_Frame_Rate = "N/A"
                Value_Audio_Format = "N/A"
                Value_Audio_Bit_Rate = "N/A"
                Value_Audio_Channel = "N/A"
                Value_Audio_Sampling_Rate = "N/A"
                Value_Audio_Frame_Rate = "N/A"
                Value_Audio_Compression_Mode = "N/A"
                CurrentSubItem2 = ""

                ' A line whose first colon is past position 0 is a field of the current section.
                ' Any other line, including a blank one, sets the current section.
                For Each Str As String In Values
                    m = Str.IndexOf(":"c)
                    If 0 < m Then
                        ' The key stops one character before the colon and the value starts one
                        ' after it. For example, "Format    : AVC" gives the key "Format" and the
                        ' value "AVC". A value that contains colons stays whole, because only the
                        ' first colon splits the line.
                        Tmp = Str.Substring(0, m - 1).Trim()
                        Tmp2 = Str.Substring(m + 1, Str.Length - m - 1).Trim()

                        ' Only fields in the General, Video and Audio sections are kept. If a
                        ' section name repeats, its later values overwrite the earlier ones.
                        If CurrentSubItem2 = "General" Then
                            Select Case Tmp
                                Case "Format"
                                    Value_Format = Tmp2
                                Case "File size"
                                    Value_File_Size = Tmp2
                                Case "Duration"
                                    Value_Duration = Tmp2
                                Case "Frame rate"
                                    Value_Frame_Rate = Tmp2
                                Case "Writing application"
                                    Value_Writing_Application = Tmp2
                            End Select
                        ElseIf CurrentSubItem2 = "Video" Then
                            Select Case Tmp
                                Case "Format"
                                    Value_Format_Parent = Tmp2
                                Case "Duration"
                                    Value_Playback_Duration = Tmp2
                                Case "Bit rate"
                                    Value_Bit_Rate = Tmp2
                                Case "Width"
                                    Value_Width = Tmp2
                                    ' The display text keeps its original form, while the number
                                    ' is parsed after removing "pixels" and all whitespace. For
                                    ' example, "1 920 pixels" becomes 1920. If parsing fails,
                                    ' TryParse leaves 0.
                                    Tmp2 = Tmp2.Replace("pixels", "")
                                    Tmp2 = System.Text.RegularExpressions.Regex.Replace(Tmp2, "\s", "")
                                    If Integer.TryParse(Tmp2.Trim(), Value_Valid_Width) = True Then
                                    End If
                                Case "Height"
                                    Value_Valid_Height = Tmp2
                                    Tmp2 = Tmp2.Replace("pixels", "")
                                    Tmp2 = System.Text.RegularExpressions.Regex.Replace(Tmp2, "\s", "")
                                    If Integer.TryParse(Tmp2.Trim(), Value_Valid_Height_num) = True Then
                                    End If
                                Case "Display aspect ratio"
                                    Value_Display_Ratio = Tmp2
                                Case "Frame rate"
                                    Value_Video_Frame_Rate = Tmp2
                            End Select
                        ElseIf CurrentSubItem2 = "Audio" Then
                            Select Case Tmp
                                Case "Format"
                                    Value_Audio_Format = Tmp2
                                Case "Bit rate"
                                    Value_Audio_Bit_Rate = Tmp2
                                Case "Channel(s)"
                                    Value_Audio_Channel = Tmp2
                                Case "Sampling rate"
                                    Value_Audio_Sampling_Rate = Tmp2
                                Case "Frame rate"
                                    Value_Audio_Frame_Rate = Tmp2
                                Case "Compression mode"
                                    Value_Audio_Compression_Mode = Tmp2
                            End Select
                        End If
                    Else
                        ' A blank line sets the section to "", so the lines after it are ignored
                        ' until the next heading.
                        CurrentSubItem2 = Str.Trim()
                    End If
                Next

                ' Without a Format in a Video section the file is rejected, so audio-only files
                ' are logged as corrupt together with their general format.
                If Value_Format_Parent = "N/A" Then
                    If (RichTextBox1.TextLength <> 0) Then
                        RichTextBox1.Text = RichTextBox1.Text + vbCrLf
                    End If
                    InpErr += 1
                    RichTextBox1.Text = RichTextBox1.Text + Corrupt_File + name_String + File_Path + "   << " + Format_String + Value_Format.Trim() + " >>"
                Else
                    File_Name = Path.GetFileName(File_Path)
                    ' Names longer than 20 characters are cut to 10 characters plus "..." plus the
                    ' extension. For example, "a_long_recording_name.mkv" becomes
                    ' "a_long_rec....mkv", since GetExtension returns ".mkv" with its dot.
                    If File_Name.Length > 20 Then
                        File_Name = File_Name.Substring(0, 10) + "..." + Path.GetExtension(File_Name)
                    End If

                    ' Columns 1 to 3 show the parsed general, video and audio details. Columns 4
                    ' to 6 show the output settings in force when the file was added.
                    Dim SubItem1 As String = name_String + File_Name
                    SubItem1 += vbCrLf + Format_String + Value_Format.Trim()
                    SubItem1 += vbCrLf + File_Size_String + Value_File_Size.Trim()
                    SubItem1 += vbCrLf + Duration_String + Value_Duration.Trim()
                    SubItem1 += vbCrLf + Frame_Rate_String + Value_Frame_Rate.Trim()
                    SubItem1 += vbCrLf + Writing_Application_String + Value_Writing_Application.Trim()

                    Dim SubItem2 As String = Video_Format_String + Value_Format_Parent.Trim()
                    SubItem2 += vbCrLf + Duration_String + Value_Playback_Duration.Trim()
                    SubItem2 += vbCrLf + Width_Height_String + Value_Width.Trim() + " x " + Value_Valid_Height.Trim()
                    SubItem2 += vbCrLf + Bit_Rate_String + Value_Bit_Rate.Trim()
                    SubItem2 += vbCrLf + Frame_Rate_String + Value_Video_Frame_Rate.Trim()
                    SubItem2 += vbCrLf + Display_Ratio_String + Value_Display_Ratio.Trim()

                    Dim SubItem3 As String = Audio_Format_String + Value_Audio_Format.Trim()
                    SubItem3 += vbCrLf + Bit_Rate_String + Value_Audio_Bit_Rate.Trim()
                    SubItem3 += vbCrLf + Audio_Channel_String + Value_Audio_Channel.Trim()
                    SubItem3 += vbCrLf + Audio_Sampling_Rate_String + Value_Audio_Sampling_Rate.Trim()
                    SubItem3 += vbCrLf + Frame_Rate_String + Value_Audio_Frame_Rate.Trim()
                    SubItem3 += vbCrLf + Audio_Compression_Mode_String + Value_Audio_Compression_Mode.Trim()

                    Dim SubItem4 As String = VCodec_Name_String + ComboBox4.Text
                    SubItem4 += vbCrLf + VCodec_String + ComboBox8.Text

                    Dim SubItem5 As String
                    ' When CheckBox3 is checked, the quality value from TrackBar3 is used and bit
                    ' rate is shown as invalid. Otherwise quality is shown as invalid and bit rate
                    ' as "< Original >" or its localized text.
                    If (CheckBox3.Checked = True) Then
                        SubItem5 = Quality_String & TrackBar3.Value
                        SubItem4 += vbCrLf + Bit_Rate_String + Invalid_String
                    Else
                        SubItem5 = Quality_String + Invalid_String
                        SubItem4 += vbCrLf + Bit_Rate_String + Msg44_String
                    End If

                    SubItem4 += vbCrLf + Resolution_String + Msg44_String ' Resolution
                    SubItem4 += vbCrLf + Frame_Rate_String + Msg44_String
                    SubItem4 += vbCrLf + Display_Ratio_String + Msg44_String

                    If (CheckBox2.Checked = True) Then
                        SubItem5 += vbCrLf + Minterpolate_String + Valid_String
                    Else
                        SubItem5 += vbCrLf + Minterpolate_String + Invalid_String
                    End If

                    If (CheckBox1.Checked = True) Then
                        SubItem5 += vbCrLf + Deinterlace_String + Valid_String
                    Else
                        SubItem5 += vbCrLf + Deinterlace_String + Invalid_String
                    End If

                    If (CheckBox6.Checked = True) Then
                        SubItem5 += vbCrLf + Letter_Box_String + Valid_String
                    Else
                        SubItem5 += vbCrLf + Letter_Box_String + Invalid_String
                    End If

                    ' Every newly loaded file resets the magnification filter to RadioButton3, and
                    ' that button's text is what gets shown.
                    RadioButton3.Checked = True
                    SubItem5 += vbCrLf + Video_MagFilter_String + RadioButton3.Text

                    Dim SubItem6 As String = ACodec_Name_String + ComboBox5.Text
                    SubItem6 += vbCrLf + ACodec_String + ComboBox9.Text
                    SubItem6 += vbCrLf + Audio_Channel_String + Msg44_String
                    SubItem6 += vbCrLf + Bit_Rate_String + Msg44_String
                    SubItem6 += vbCrLf + Audio_Sampling_Rate_String + Msg44_String

                    DataGridView1.Rows.Add()
                    ' Each column is written at Rows.Count - 1, which is the row just added.
                    ' Column 0 starts with the placeholder image, which the progress handler later
                    ' replaces.
                    DataGridView1(0, DataGridView1.Rows.Count - 1).Value = ImageList1.Images(0)
                    DataGridView1(1, DataGridView1.Rows.Count - 1).Value = SubItem1
                    DataGridView1(2, DataGridView1.Rows.Count - 1).Value = SubItem2
                    DataGridView1(3, DataGridView1.Rows.Count - 1).Value = SubItem3
                    DataGridView1(4, DataGridView1.Rows.Count - 1).Value = SubItem4
                    DataGridView1(5, DataGridView1.Rows.Count - 1).Value = SubItem5
                    DataGridView1(6, DataGridView1.Rows.Count - 1).Value = SubItem6
                    DataGridView1(7, DataGridView1.Rows.Count - 1).Value = File_Path
                    ' VVC rows are marked "*" at once, so the progress handler skips them and
                    ' never runs ffmpeg. Every other row gets "" and waits for a thumbnail.
                    If Value_Format_Parent.Trim().ToUpper = "VVC" Then
                        DataGridView1(8, DataGridView1.Rows.Count - 1).Value = "*"
                    Else
                        DataGridView1(8, DataGridView1.Rows.Count - 1).Value = ""
                    End If
                    DataGridView1.Rows(DataGridView1.Rows.Count - 1).Selected = True
                    ' The new row is selected before Output_settings_change runs.
                    Output_settings_change()

                    Cursor = Cursors.Default
                End If

            End If
        End If
    End Sub
#End Region
End Class
