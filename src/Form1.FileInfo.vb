' Shows details of the media file in the selected grid row and loads that row's planned output
' settings into the form's controls. V_File_Info first looks up every label in the Message and
' Msg_String tables. It then runs the program named by MediaInfo on the path in Cells(7) and files
' that program's General, Video and Audio key and value lines into ListView1 through AddNewLVItem,
' keeping chosen source values in the shared Sauce_ fields. Next it reads the setting text in
' Cells(4), (5) and (6) into the Out_ fields and option controls, fills empty Out_ values from the
' Sauce_ ones, and turns bit rates and frame rates into whole numbers clamped to NumericUpDown2, 3
' and 4. Only after all that does it call Output_settings and Output_settings_change, and any
' failure along the way ends in a message box chosen by exception type.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments; everything it uses comes from the form: the selected DataGridView1 row,
    ''' the Message and Msg_String tables, TempFolder, MediaInfo and Quote. It writes the shared
    ''' Sauce_ and Out_ fields, ListView1, PictureBox1, CheckBox6, RadioButton3 to RadioButton7,
    ''' NumericUpDown2, 3 and 4 and the status bar, so code that reads those fields must run after
    ''' it. It works on SelectedRows(0) only, so with several rows selected only the first entry of
    ''' that collection is shown.
    ''' </summary>
    Private Sub V_File_Info()
        ' GetRowCount with the Selected state counts selected rows only. With none, the list is
        ' emptied and nothing else changes, so the picture, spinners and Sauce_ and Out_ fields
        ' keep the previous file's values.
        If DataGridView1.Rows.GetRowCount(DataGridViewElementStates.Selected) = 0 Then
            ListView1.Items.Clear()
        Else
            ' Every Sauce_ and Out_ field is emptied first so nothing from the previously shown
            ' file survives. A stream or setting the new file lacks leaves its field empty, and
            ' the fallbacks further down then copy an empty source value rather than a stale one.
            Sauce_Resolution_W = ""
            Sauce_Resolution_H = ""
            Sauce_Frame_rate = ""
            Sauce_Video_Bitrate = ""
            Sauce_Aspect_rate = ""
            Sauce_Sampling_rate = ""
            Sauce_Channel = ""
            Sauce_Audio_Bitrate = ""
            Out_Video_Bitrate = ""
            Out_Frame_rate = ""
            Out_Resolution = ""
            Out_Sampling_rate = ""
            Out_Audio_Bitrate = ""
            Out_Aspect_rate = ""
            Out_Quality = ""
            Out_Channel = ""

            ' Reused twice: first as the position of a message key in Message, later as the
            ' position of the colon in each line of the program's output.
            Dim Find_Index As Integer

            'ファイル・フォルダエラー関連 Msg15,16,17,18,19,21,25-----------
            Dim FNF_Str As String
            ' Message and Msg_String work as parallel arrays: the index where the key is found in
            ' Message picks the text from Msg_String. Array.IndexOf returns -1 when the key is
            ' missing, and then the English default in the Else branch is used, so the screen
            ' still gets a label when a language table lacks an entry. Every lookup that follows
            ' repeats this pattern.
            Find_Index = Array.IndexOf(Message, "Msg15")
            If Find_Index <> (-1) Then
                FNF_Str = Msg_String(Find_Index)
            Else
                FNF_Str = "File not found."
            End If

            Dim MovedDeleted_Str As String
            ' Shown together with the not-found text in one message box, joined by a line break.
            Find_Index = Array.IndexOf(Message, "Msg16")
            If Find_Index <> (-1) Then
                MovedDeleted_Str = Msg_String(Find_Index)
            Else
                MovedDeleted_Str = "It may have been moved or deleted."
            End If

            Dim ERROR_Str As String
            ' Used as the caption of every error box this method shows.
            Find_Index = Array.IndexOf(Message, "Msg17")
            If Find_Index <> (-1) Then
                ERROR_Str = Msg_String(Find_Index)
            Else
                ERROR_Str = "Error"
            End If

            Dim Locked_Str As String
            ' Shown for any IOException that is not a FileNotFoundException, followed by the
            ' exception's own message.
            Find_Index = Array.IndexOf(Message, "Msg18")
            If Find_Index <> (-1) Then
                Locked_Str = Msg_String(Find_Index)
            Else
                Locked_Str = "The file may be locked."
            End If

            Dim Permissions_Str As String
            Find_Index = Array.IndexOf(Message, "Msg19")
            If Find_Index <> (-1) Then
                Permissions_Str = Msg_String(Find_Index)
            Else
                Permissions_Str = "You do not have the required permissions."
            End If

            Dim Error2_Str As String
            Find_Index = Array.IndexOf(Message, "Msg21")
            If Find_Index <> (-1) Then
                Error2_Str = Msg_String(Find_Index)
            Else
                Error2_Str = "An error has occurred."
            End If

            Dim NotFound_Str As String
            ' This text goes to the status bar when the selected path fails File.Exists.
            Find_Index = Array.IndexOf(Message, "Msg25")
            If Find_Index <> (-1) Then
                NotFound_Str = Msg_String(Find_Index)
            Else
                NotFound_Str = "The folder was not found."
            End If

            Dim ORG_STR As String
            ' ORG_STR marks a setting that keeps the source value. It is deleted from the Out_
            ' text further down, and an Out_ value left empty by that deletion is filled from the
            ' matching Sauce_ value. The text must match what the grid cells hold character for
            ' character; otherwise the marker stays in the value, the number parse fails, and the
            ' result ends at the spinner's minimum.
            Find_Index = Array.IndexOf(Message, "Msg44")
            If Find_Index <> (-1) Then
                ORG_STR = Msg_String(Find_Index)
            Else
                ORG_STR = "< Original >"
            End If

            Dim File_Path_STR As String
            ' Label of the first ListView row, which holds the full path rather than anything read
            ' from the program's output.
            Find_Index = Array.IndexOf(Message, "Msg77")
            If Find_Index <> (-1) Then
                File_Path_STR = Msg_String(Find_Index)
            Else
                File_Path_STR = "File Path"
            End If

            Dim Format_STR As String
            ' The labels from here to Msg117 caption the ListView rows. Each row is chosen by an
            ' exact English key match on the program's output, so only the keys in the Select Case
            ' blocks have to stay in English while these display texts can be translated.
            Find_Index = Array.IndexOf(Message, "Msg78")
            If Find_Index <> (-1) Then
                Format_STR = Msg_String(Find_Index)
            Else
                Format_STR = "Format"
            End If

            Dim Format_Info_STR As String
            Find_Index = Array.IndexOf(Message, "Msg79")
            If Find_Index <> (-1) Then
                Format_Info_STR = Msg_String(Find_Index)
            Else
                Format_Info_STR = "Format/Info"
            End If

            Dim File_Size_STR As String
            Find_Index = Array.IndexOf(Message, "Msg80")
            If Find_Index <> (-1) Then
                File_Size_STR = Msg_String(Find_Index)
            Else
                File_Size_STR = "File size"
            End If

            Dim Duration_STR As String
            Find_Index = Array.IndexOf(Message, "Msg81")
            If Find_Index <> (-1) Then
                Duration_STR = Msg_String(Find_Index)
            Else
                Duration_STR = "Duration"
            End If

            Dim Frame_rate_STR As String
            Find_Index = Array.IndexOf(Message, "Msg82")
            If Find_Index <> (-1) Then
                Frame_rate_STR = Msg_String(Find_Index)
            Else
                Frame_rate_STR = "Frame rate"
            End If

            Dim Writing_application_STR As String
            Find_Index = Array.IndexOf(Message, "Msg83")
            If Find_Index <> (-1) Then
                Writing_application_STR = Msg_String(Find_Index)
            Else
                Writing_application_STR = "Writing application"
            End If

            Dim Format_profile_STR As String
            Find_Index = Array.IndexOf(Message, "Msg84")
            If Find_Index <> (-1) Then
                Format_profile_STR = Msg_String(Find_Index)
            Else
                Format_profile_STR = "Format profile"
            End If

            Dim Format_settings_STR As String
            Find_Index = Array.IndexOf(Message, "Msg85")
            If Find_Index <> (-1) Then
                Format_settings_STR = Msg_String(Find_Index)
            Else
                Format_settings_STR = "Format settings"
            End If

            Dim Format_settings_CABAC_STR As String
            Find_Index = Array.IndexOf(Message, "Msg86")
            If Find_Index <> (-1) Then
                Format_settings_CABAC_STR = Msg_String(Find_Index)
            Else
                Format_settings_CABAC_STR = "Format settings, CABAC"
            End If

            Dim Format_settings_Reference_frames_STR As String
            Find_Index = Array.IndexOf(Message, "Msg87")
            If Find_Index <> (-1) Then
                Format_settings_Reference_frames_STR = Msg_String(Find_Index)
            Else
                Format_settings_Reference_frames_STR = "Format settings, Reference frames"
            End If

            Dim Codec_ID_STR As String
            Find_Index = Array.IndexOf(Message, "Msg88")
            If Find_Index <> (-1) Then
                Codec_ID_STR = Msg_String(Find_Index)
            Else
                Codec_ID_STR = "Codec ID"
            End If

            Dim Codec_ID_Info_STR As String
            Find_Index = Array.IndexOf(Message, "Msg89")
            If Find_Index <> (-1) Then
                Codec_ID_Info_STR = Msg_String(Find_Index)
            Else
                Codec_ID_Info_STR = "Codec ID/Info"
            End If

            Dim Bit_rate_STR As String
            Find_Index = Array.IndexOf(Message, "Msg90")
            If Find_Index <> (-1) Then
                Bit_rate_STR = Msg_String(Find_Index)
            Else
                Bit_rate_STR = "Bit rate"
            End If

            Dim Width_STR As String
            Find_Index = Array.IndexOf(Message, "Msg91")
            If Find_Index <> (-1) Then
                Width_STR = Msg_String(Find_Index)
            Else
                Width_STR = "Width"
            End If

            Dim Height_STR As String
            Find_Index = Array.IndexOf(Message, "Msg92")
            If Find_Index <> (-1) Then
                Height_STR = Msg_String(Find_Index)
            Else
                Height_STR = "Height"
            End If

            Dim Display_aspect_ratio_STR As String
            Find_Index = Array.IndexOf(Message, "Msg93")
            If Find_Index <> (-1) Then
                Display_aspect_ratio_STR = Msg_String(Find_Index)
            Else
                Display_aspect_ratio_STR = "Display aspect ratio"
            End If

            Dim FrameCount_STR As String
            Find_Index = Array.IndexOf(Message, "Msg94")
            If Find_Index <> (-1) Then
                FrameCount_STR = Msg_String(Find_Index)
            Else
                FrameCount_STR = "FrameCount"
            End If

            Dim Frame_rate_mode_STR As String
            Find_Index = Array.IndexOf(Message, "Msg95")
            If Find_Index <> (-1) Then
                Frame_rate_mode_STR = Msg_String(Find_Index)
            Else
                Frame_rate_mode_STR = "Frame rate mode"
            End If

            Dim Minimum_frame_rate_STR As String
            Find_Index = Array.IndexOf(Message, "Msg96")
            If Find_Index <> (-1) Then
                Minimum_frame_rate_STR = Msg_String(Find_Index)
            Else
                Minimum_frame_rate_STR = "Minimum frame rate"
            End If

            Dim Maximum_frame_rate_STR As String
            Find_Index = Array.IndexOf(Message, "Msg97")
            If Find_Index <> (-1) Then
                Maximum_frame_rate_STR = Msg_String(Find_Index)
            Else
                Maximum_frame_rate_STR = "Maximum frame rate"
            End If

            Dim Color_space_STR As String
            Find_Index = Array.IndexOf(Message, "Msg98")
            If Find_Index <> (-1) Then
                Color_space_STR = Msg_String(Find_Index)
            Else
                Color_space_STR = "Color space"
            End If

            Dim Chroma_subsampling_STR As String
            Find_Index = Array.IndexOf(Message, "Msg99")
            If Find_Index <> (-1) Then
                Chroma_subsampling_STR = Msg_String(Find_Index)
            Else
                Chroma_subsampling_STR = "Chroma subsampling"
            End If

            Dim Bit_depth_STR As String
            Find_Index = Array.IndexOf(Message, "Msg100")
            If Find_Index <> (-1) Then
                Bit_depth_STR = Msg_String(Find_Index)
            Else
                Bit_depth_STR = "Bit depth"
            End If

            Dim Scan_type_STR As String
            Find_Index = Array.IndexOf(Message, "Msg101")
            If Find_Index <> (-1) Then
                Scan_type_STR = Msg_String(Find_Index)
            Else
                Scan_type_STR = "Scan type"
            End If

            Dim Bits_Pixel_x_Frame_STR As String
            Find_Index = Array.IndexOf(Message, "Msg102")
            If Find_Index <> (-1) Then
                Bits_Pixel_x_Frame_STR = Msg_String(Find_Index)
            Else
                Bits_Pixel_x_Frame_STR = "Bits/(Pixel*Frame)"
            End If

            Dim Stream_size_STR As String
            Find_Index = Array.IndexOf(Message, "Msg103")
            If Find_Index <> (-1) Then
                Stream_size_STR = Msg_String(Find_Index)
            Else
                Stream_size_STR = "Stream size"
            End If

            Dim Title_STR As String
            Find_Index = Array.IndexOf(Message, "Msg104")
            If Find_Index <> (-1) Then
                Title_STR = Msg_String(Find_Index)
            Else
                Title_STR = "Title"
            End If

            Dim Encoded_date_STR As String
            Find_Index = Array.IndexOf(Message, "Msg105")
            If Find_Index <> (-1) Then
                Encoded_date_STR = Msg_String(Find_Index)
            Else
                Encoded_date_STR = "Encoded date"
            End If

            Dim Tagged_date_STR As String
            Find_Index = Array.IndexOf(Message, "Msg106")
            If Find_Index <> (-1) Then
                Tagged_date_STR = Msg_String(Find_Index)
            Else
                Tagged_date_STR = "Tagged date"
            End If

            Dim Color_range_STR As String
            Find_Index = Array.IndexOf(Message, "Msg107")
            If Find_Index <> (-1) Then
                Color_range_STR = Msg_String(Find_Index)
            Else
                Color_range_STR = "Color range"
            End If

            Dim Color_primaries_STR As String
            Find_Index = Array.IndexOf(Message, "Msg108")
            If Find_Index <> (-1) Then
                Color_primaries_STR = Msg_String(Find_Index)
            Else
                Color_primaries_STR = "Color primaries"
            End If

            Dim Transfer_characteristics_STR As String
            Find_Index = Array.IndexOf(Message, "Msg109")
            If Find_Index <> (-1) Then
                Transfer_characteristics_STR = Msg_String(Find_Index)
            Else
                Transfer_characteristics_STR = "Transfer characteristics"
            End If

            Dim Matrix_coefficients_STR As String
            Find_Index = Array.IndexOf(Message, "Msg110")
            If Find_Index <> (-1) Then
                Matrix_coefficients_STR = Msg_String(Find_Index)
            Else
                Matrix_coefficients_STR = "Matrix coefficients"
            End If

            Dim Codec_configuration_box_STR As String
            Find_Index = Array.IndexOf(Message, "Msg111")
            If Find_Index <> (-1) Then
                Codec_configuration_box_STR = Msg_String(Find_Index)
            Else
                Codec_configuration_box_STR = "Codec configuration box"
            End If

            Dim Bit_rate_mode_STR As String
            Find_Index = Array.IndexOf(Message, "Msg112")
            If Find_Index <> (-1) Then
                Bit_rate_mode_STR = Msg_String(Find_Index)
            Else
                Bit_rate_mode_STR = "Bit rate mode"
            End If

            Dim Channel_STR As String
            Find_Index = Array.IndexOf(Message, "Msg113")
            If Find_Index <> (-1) Then
                Channel_STR = Msg_String(Find_Index)
            Else
                Channel_STR = "Channel(s)"
            End If

            Dim Channel_layout_STR As String
            Find_Index = Array.IndexOf(Message, "Msg114")
            If Find_Index <> (-1) Then
                Channel_layout_STR = Msg_String(Find_Index)
            Else
                Channel_layout_STR = "Channel layout"
            End If

            Dim Sampling_rate_STR As String
            Find_Index = Array.IndexOf(Message, "Msg115")
            If Find_Index <> (-1) Then
                Sampling_rate_STR = Msg_String(Find_Index)
            Else
                Sampling_rate_STR = "Sampling rate"
            End If

            Dim Compression_mode_STR As String
            Find_Index = Array.IndexOf(Message, "Msg116")
            If Find_Index <> (-1) Then
                Compression_mode_STR = Msg_String(Find_Index)
            Else
                Compression_mode_STR = "Compression mode"
            End If

            Dim Source_stream_size_STR As String
            Find_Index = Array.IndexOf(Message, "Msg117")
            If Find_Index <> (-1) Then
                Source_stream_size_STR = Msg_String(Find_Index)
            Else
                Source_stream_size_STR = "Source stream size"
            End If

            Dim Selected_files_STR As String
            ' Ends with its own separator, so the status bar text is this prefix followed directly
            ' by the path.
            Find_Index = Array.IndexOf(Message, "Msg118")
            If Find_Index <> (-1) Then
                Selected_files_STR = Msg_String(Find_Index)
            Else
                Selected_files_STR = "Selected files : "
            End If

            Dim Frame_rate_STR2 As String
            ' This and the other labels ending in ' : ' are matched against the setting text
            ' stored in grid cells 4 to 6, not against the program's output. A setting line is
            ' found by IndexOf on the label, and its value is what Replace leaves after deleting
            ' the label, so the label must appear in the cell text exactly as here.
            Find_Index = Array.IndexOf(Message, "Msg153")
            If Find_Index <> (-1) Then
                Frame_rate_STR2 = Msg_String(Find_Index)
            Else
                Frame_rate_STR2 = "Frame rate : "
            End If

            Dim Bit_rate2_STR As String
            ' One label serves both the video bit rate in Cells(4) and the audio bit rate in
            ' Cells(6); the two are kept apart only by which cell each loop reads.
            Find_Index = Array.IndexOf(Message, "Msg156")
            If Find_Index <> (-1) Then
                Bit_rate2_STR = Msg_String(Find_Index)
            Else
                Bit_rate2_STR = "Bit rate : "
            End If

            Dim Display_aspect_ratio_STR2 As String
            Find_Index = Array.IndexOf(Message, "Msg158")
            If Find_Index <> (-1) Then
                Display_aspect_ratio_STR2 = Msg_String(Find_Index)
            Else
                Display_aspect_ratio_STR2 = "Display aspect ratio : "
            End If

            Dim Sampling_rate2_STR As String
            Find_Index = Array.IndexOf(Message, "Msg161")
            If Find_Index <> (-1) Then
                Sampling_rate2_STR = Msg_String(Find_Index)
            Else
                Sampling_rate2_STR = "Sampling rate : "
            End If

            Dim Resolution2_STR As String
            Find_Index = Array.IndexOf(Message, "Msg166")
            If Find_Index <> (-1) Then
                Resolution2_STR = Msg_String(Find_Index)
            Else
                Resolution2_STR = "Resolution : "
            End If

            Dim Valid_STR As String
            ' Compared for equality with the letterbox value, so only exactly this text checks
            ' CheckBox6.
            Find_Index = Array.IndexOf(Message, "Msg171")
            If Find_Index <> (-1) Then
                Valid_STR = Msg_String(Find_Index)
            Else
                Valid_STR = "Valid"
            End If

            Dim Letter_box_STR As String
            Find_Index = Array.IndexOf(Message, "Msg191")
            If Find_Index <> (-1) Then
                Letter_box_STR = Msg_String(Find_Index)
            Else
                Letter_box_STR = "Letter box : "
            End If

            Dim Magnification_Filter_STR As String
            ' The value after this label is compared with the Text of RadioButton3 to
            ' RadioButton7, so the cell must hold a button's caption as shown on the form.
            Find_Index = Array.IndexOf(Message, "Msg192")
            If Find_Index <> (-1) Then
                Magnification_Filter_STR = Msg_String(Find_Index)
            Else
                Magnification_Filter_STR = "Magnification Filter : "
            End If

            Dim Quality_Level_STR As String
            ' The text after this label is stored in Out_Quality unchanged; unlike most Out_
            ' fields it is neither stripped of ORG_STR nor filled from a source value.
            Find_Index = Array.IndexOf(Message, "Msg165")
            If Find_Index <> (-1) Then
                Quality_Level_STR = Msg_String(Find_Index)
            Else
                Quality_Level_STR = "Quality Level Adjustment : "
            End If

            Dim Channel2_STR As String
            ' The channel value after this label goes into Out_Channel as text and, like
            ' Out_Quality, gets no ORG_STR removal and no source fallback.
            Find_Index = Array.IndexOf(Message, "Msg160")
            If Find_Index <> (-1) Then
                Channel2_STR = Msg_String(Find_Index)
            Else
                Channel2_STR = "Channel : "
            End If

            ' Everything that touches the file, the external program or the grid cells runs inside
            ' this block, so a failure ends in one of the message boxes below rather than
            ' propagating to the caller.
            Try
                Dim Selected_File As String
                ' Cells(7) holds the source path as an Object, converted to String here.
                ' File.Exists returns False for an empty, null or malformed path rather than
                ' throwing, so such a cell takes the not-found branch.
                Selected_File = DataGridView1.SelectedRows(0).Cells(7).Value

                If Not IO.File.Exists(Selected_File) Then
                    ' The row is only reported, not removed from the grid, so selecting it again
                    ' repeats the same message.
                    MessageBox.Show(FNF_Str + vbCrLf + MovedDeleted_Str, ERROR_Str, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ToolStripStatusLabel2.Text = NotFound_Str
                Else
                    ' The wait cursor and the hidden list cover the blocking run of the external
                    ' program and the row-by-row filling of ListView1, so the list is not
                    ' repainted after each added item.
                    Cursor = Cursors.WaitCursor
                    ListView1.Visible = False
                    ListView1.Items.Clear()

                    ' X8 renders the 32-bit hash as eight uppercase hex digits with leading zeros:
                    ' a hash of 0x1A2B gives 00001A2B, so a file clip.mp4 would be looked for as
                    ' clip_00001A2B.PNG.
                    If IO.File.Exists(TempFolder & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(Selected_File) & "_" & Selected_File.GetHashCode().ToString("X8") & ".PNG") Then
                        ' The thumbnail is looked up in TempFolder by base name and the hash of the
                        ' full path, the name BackgroundWorker2_ProgressChanged gives it. When none
                        ' exists, ImageList1's first image is shown.
                        PictureBox1.ImageLocation = TempFolder & Path.DirectorySeparatorChar & Path.GetFileNameWithoutExtension(Selected_File) & "_" & Selected_File.GetHashCode().ToString("X8") & ".PNG"
                    Else
                        PictureBox1.Image = ImageList1.Images.Item(0)
                    End If

                    Dim output As String = ""
                    ' Using disposes the process object even if Start or the read throws; the
                    ' exception then reaches the handlers below.
                    Using myProcess As New Process
                        ' The program path comes from the MediaInfo field. If that program cannot
                        ' be started, Process.Start throws a Win32Exception, which lands in the
                        ' general Exception handler.
                        myProcess.StartInfo.FileName = MediaInfo
                        myProcess.StartInfo.RedirectStandardOutput = True
                        myProcess.StartInfo.CreateNoWindow = True 'コンソールを開かない
                        ' Redirecting standard output requires UseShellExecute to be False; with
                        ' True, Start throws InvalidOperationException.
                        myProcess.StartInfo.UseShellExecute = False
                        ' {0} appears twice, so Quote is placed on both sides of the path.
                        myProcess.StartInfo.Arguments = String.Format(" {0}{1}{0}", Quote, Selected_File)
                        myProcess.Start()
                        ' ReadToEnd returns only when the program closes its output, so the UI
                        ' thread waits here for the whole run. Neither standard error nor the exit
                        ' code is read, so a run that prints nothing just yields an almost empty
                        ' list.
                        output = myProcess.StandardOutput.ReadToEnd
                        myProcess.Dispose()
                    End Using

                    Dim lines As String()
                    ' Splitting on line feeds leaves any carriage return at the end of each piece;
                    ' the Trim calls on headings, keys and values below remove it.
                    lines = output.Split(vbLf)

                    ' Outline_W holds the current section heading. It starts empty, so key lines
                    ' before the first heading match no section and are skipped.
                    Dim Outline_W As String = ""

                    ' The path row is added before parsing, so it heads the General rows even when
                    ' the output is empty.
                    AddNewLVItem(File_Path_STR, Selected_File, "General")

                    For Each line1 As String In lines
                        ' A line without a colon is taken as a section heading, and a line with
                        ' one as a key and value under the current heading. A blank line also has
                        ' no colon and sets the heading to empty, so keys after it are skipped
                        ' until the next heading.
                        Find_Index = line1.IndexOf(":")
                        If (Find_Index = (-1)) Then
                            '見つからなかったとき

                            Outline_W = line1.Trim
                        Else
                            '見つかったとき

                            Dim Key As String
                            Dim Value As String

                            ' The key takes the characters before the colon minus the one just
                            ' before it, and is then trimmed. For 'Width    : 1 920 pixels' the
                            ' colon is at index 9, Substring(0, 8) gives 'Width   ', and Trim
                            ' gives 'Width'.
                            Key = line1.Substring(0, Find_Index - 1)
                            Key = Key.Trim
                            ' Length - Find_Index - 1 is exactly the rest of the line after the
                            ' colon, so only the first colon splits the line and a value holding
                            ' colons, such as '16:9', keeps them. In the example this gives ' 1
                            ' 920 pixels', trimmed to '1 920 pixels'.
                            Value = line1.Substring(Find_Index + 1, line1.Length - (Find_Index) - 1)
                            Value = Value.Trim
                            ' Only headings exactly equal to 'General', 'Video' or 'Audio' are
                            ' used. Under any other heading, including one with extra text after
                            ' the word, every key matches no branch and is dropped.
                            If Outline_W = "General" Then
                                Select Case Key
                                    ' In the General section these six keys are listed and nothing
                                    ' goes into shared fields; its frame rate is shown only, and
                                    ' Sauce_Frame_rate comes from the Video section.
                                    Case "Format"
                                        'フォーマット
                                        AddNewLVItem(Format_STR, Value, "General")
                                    Case "Format/Info"
                                        'フォーマット/情報
                                        AddNewLVItem(Format_Info_STR, Value, "General")
                                    Case "File size"
                                        'ファイルサイズ
                                        AddNewLVItem(File_Size_STR, Value, "General")
                                    Case "Duration"
                                        '持続時間
                                        AddNewLVItem(Duration_STR, Value, "General")
                                    Case "Frame rate"
                                        'フレームレート
                                        AddNewLVItem(Frame_rate_STR, Value, "General")
                                    Case "Writing application"
                                        '書き込みアプリケーション
                                        AddNewLVItem(Writing_application_STR, Value, "General")
                                End Select

                            ElseIf Outline_W = "Video" Then
                                ' Every listed key becomes a row under 'Video'. Five of them also
                                ' feed shared fields: bit rate, width, height, display aspect
                                ' ratio and frame rate. If more than one section is headed exactly
                                ' 'Video', each later one overwrites those fields, so the last
                                ' stream's values win.
                                Select Case Key
                                    Case "Format"   'フォーマット
                                        AddNewLVItem(Format_STR, Value, "Video")
                                    Case "Format/Info"  'フォーマット/情報
                                        AddNewLVItem(Format_Info_STR, Value, "Video")
                                    Case "Format profile"   'フォーマットプロファイル
                                        AddNewLVItem(Format_profile_STR, Value, "Video")
                                    Case "Format settings"  'フォーマット設定
                                        AddNewLVItem(Format_settings_STR, Value, "Video")
                                    Case "Format settings, CABAC"   'フォーマット設定、CABAC
                                        AddNewLVItem(Format_settings_CABAC_STR, Value, "Video")
                                    Case "Format settings, Reference frames"    'フォーマット設定、参照によるサンプル
                                        AddNewLVItem(Format_settings_Reference_frames_STR, Value, "Video")
                                    Case "Codec ID" 'コーデックID
                                        AddNewLVItem(Codec_ID_STR, Value, "Video")
                                    Case "Codec ID/Info"    'コーデックID/情報
                                        AddNewLVItem(Codec_ID_Info_STR, Value, "Video")
                                    Case "Duration" '持続時間
                                        AddNewLVItem(Duration_STR, Value, "Video")
                                    Case "Bit rate" 'ビットレート
                                        AddNewLVItem(Bit_rate_STR, Value, "Video")
                                        ' Stored with its unit and spacing, e.g. '5 000 kb/s'; the
                                        ' bit rate block further down strips spaces and units and
                                        ' converts it to a whole number.
                                        Sauce_Video_Bitrate = Value
                                    Case "Width"    '幅
                                        AddNewLVItem(Width_STR, Value, "Video")
                                        ' Width and height are reduced to bare digits: '1 920
                                        ' pixels' loses 'pixels' and then every space, leaving
                                        ' '1920'. They are joined later as '1920x1080' when the
                                        ' row sets no output resolution.
                                        Sauce_Resolution_W = Value
                                        Sauce_Resolution_W = Sauce_Resolution_W.Replace("pixels", "")  'テキスト置換(文字列)
                                        Sauce_Resolution_W = Sauce_Resolution_W.Replace(" ", "")  'テキスト置換(文字列)
                                    Case "Height"   '高さ
                                        AddNewLVItem(Height_STR, Value, "Video")
                                        Sauce_Resolution_H = Value
                                        Sauce_Resolution_H = Sauce_Resolution_H.Replace("pixels", "")  'テキスト置換(文字列)
                                        Sauce_Resolution_H = Sauce_Resolution_H.Replace(" ", "")  'テキスト置換(文字列)
                                    Case "Display aspect ratio" '表示のアスペクト比
                                        AddNewLVItem(Display_aspect_ratio_STR, Value, "Video")
                                        ' Spaces are removed so the value has the same form as
                                        ' Out_Aspect_rate after that is stripped too; '16:9' stays
                                        ' '16:9'.
                                        Sauce_Aspect_rate = Value
                                        Sauce_Aspect_rate = Sauce_Aspect_rate.Replace(" ", "")  'テキスト置換(文字列)
                                    Case "FrameCount"   'フレーム数
                                        AddNewLVItem(FrameCount_STR, Value, "Video")
                                    Case "Frame rate mode"  'フレームレートモード
                                        AddNewLVItem(Frame_rate_mode_STR, Value, "Video")
                                    Case "Frame rate"   'フレームレート
                                        AddNewLVItem(Frame_rate_STR, Value, "Video")
                                        ' Kept as printed, unit included, e.g. '29.970 FPS'; the
                                        ' frame rate block below takes the number before the first
                                        ' space.
                                        Sauce_Frame_rate = Value
                                    Case "Minimum frame rate"   '最小フレームレート
                                        AddNewLVItem(Minimum_frame_rate_STR, Value, "Video")
                                    Case "Maximum frame rate"   '最大フレームレート
                                        AddNewLVItem(Maximum_frame_rate_STR, Value, "Video")
                                    Case "Color space"  '色空間
                                        AddNewLVItem(Color_space_STR, Value, "Video")
                                    Case "Chroma subsampling"   '色の選別タイプ
                                        AddNewLVItem(Chroma_subsampling_STR, Value, "Video")
                                    Case "Bit depth"    'ビットの深さ
                                        AddNewLVItem(Bit_depth_STR, Value, "Video")
                                    Case "Scan type"    'スキャンの形式
                                        AddNewLVItem(Scan_type_STR, Value, "Video")
                                    Case "Bits/(Pixel*Frame)"   'ビット/(ピクセル*フレーム)
                                        AddNewLVItem(Bits_Pixel_x_Frame_STR, Value, "Video")
                                    Case "Stream size"  'ストリームサイズ
                                        AddNewLVItem(Stream_size_STR, Value, "Video")
                                    Case "Title"    '題目
                                        AddNewLVItem(Title_STR, Value, "Video")
                                    Case "Encoded date" 'エンコードした日付
                                        AddNewLVItem(Encoded_date_STR, Value, "Video")
                                    Case "Tagged date"  'タグ付けの日付
                                        AddNewLVItem(Tagged_date_STR, Value, "Video")
                                    Case "Color range"  'カラーレンジ
                                        AddNewLVItem(Color_range_STR, Value, "Video")
                                    Case "Color primaries"  '原色
                                        AddNewLVItem(Color_primaries_STR, Value, "Video")
                                    Case "Transfer characteristics" '伝達関数
                                        AddNewLVItem(Transfer_characteristics_STR, Value, "Video")
                                    Case "Matrix coefficients"  '行列係数
                                        AddNewLVItem(Matrix_coefficients_STR, Value, "Video")
                                    Case "Codec configuration box"  'コーデック設定ボックス
                                        AddNewLVItem(Codec_configuration_box_STR, Value, "Video")
                                End Select

                            ElseIf Outline_W = "Audio" Then
                                ' Audio keys become rows under 'Audio'. Bit rate, channels and
                                ' sampling rate also feed Sauce_ fields, each with all spaces
                                ' removed, so '128 kb/s' becomes '128kb/s' and '48.0 kHz' becomes
                                ' '48.0kHz'. As with Video, a later section headed exactly 'Audio'
                                ' overwrites them.
                                Select Case Key
                                    Case "Format"   'フォーマット
                                        AddNewLVItem(Format_STR, Value, "Audio")
                                    Case "Format/Info"      'フォーマット/情報
                                        AddNewLVItem(Format_Info_STR, Value, "Audio")
                                    Case "Codec ID"     'コーデックID
                                        AddNewLVItem(Codec_ID_STR, Value, "Audio")
                                    Case "Duration"     '持続時間
                                        AddNewLVItem(Duration_STR, Value, "Audio")
                                    Case "Bit rate mode"    'ビットレートモード
                                        AddNewLVItem(Bit_rate_mode_STR, Value, "Audio")
                                    Case "Bit rate"     'ビットレート
                                        AddNewLVItem(Bit_rate_STR, Value, "Audio")
                                        Sauce_Audio_Bitrate = Value
                                        Sauce_Audio_Bitrate = Sauce_Audio_Bitrate.Replace(" ", "")  'テキスト置換(文字列)
                                    Case "Channel(s)"   'チャンネル
                                        AddNewLVItem(Channel_STR, Value, "Audio")
                                        Sauce_Channel = Value
                                        Sauce_Channel = Sauce_Channel.Replace(" ", "")  'テキスト置換(文字列)
                                    Case "Channel layout"   'チャネルのレイアウト
                                        AddNewLVItem(Channel_layout_STR, Value, "Audio")
                                    Case "Sampling rate"    'サンプリング周波数
                                        AddNewLVItem(Sampling_rate_STR, Value, "Audio")
                                        Sauce_Sampling_rate = Value
                                        Sauce_Sampling_rate = Sauce_Sampling_rate.Replace(" ", "")  'テキスト置換(文字列)
                                    ' Shown only; no shared field holds an audio frame rate.
                                    Case "Frame rate"   'フレームレート
                                        AddNewLVItem(Frame_rate_STR, Value, "Audio")
                                    Case "Compression mode" '圧縮モード
                                        AddNewLVItem(Compression_mode_STR, Value, "Audio")
                                    Case "Stream size"  'ストリームサイズ
                                        AddNewLVItem(Stream_size_STR, Value, "Audio")
                                    Case "Source stream size"   'ソースストリームサイズ
                                        AddNewLVItem(Source_stream_size_STR, Value, "Audio")
                                    Case "Title"    '題目
                                        AddNewLVItem(Title_STR, Value, "Audio")
                                    Case "Encoded date" 'エンコードした日付
                                        AddNewLVItem(Encoded_date_STR, Value, "Audio")
                                    Case "Tagged date"  'タグ付けの日付
                                        AddNewLVItem(Tagged_date_STR, Value, "Audio")
                                End Select

                            End If

                        End If
                    Next

                    Dim Setting_Lines As String()

                    ' Cells(4) holds the planned video settings as lines of label and value.
                    ' Cells(5) holds quality level, letterbox and filter, Cells(6) the audio
                    ' settings, and Cells(7) the source path.
                    Setting_Lines = DataGridView1.SelectedRows(0).Cells(4).Value.Split(vbCrLf)

                    ' Each line is tested against the labels in this order and sets at most one
                    ' field, the first whose label it contains. A later line with the same label
                    ' overwrites the earlier value, and lines with none of these labels are
                    ' ignored.
                    For Each Setting_Line As String In Setting_Lines
                        Setting_Line = Setting_Line.Replace(vbCr, "").Replace(vbLf, "")   ' CrLf文字、Cr文字、Lf文字を削除(文字列)

                        If Setting_Line.IndexOf(Bit_rate2_STR) <> (-1) Then   'ビットレート

                            ' Replace deletes every occurrence of the label and keeps the rest, so
                            ' 'Bit rate : 5000' becomes '5000'. A marker or unit left in the text
                            ' is handled by the ORG_STR removal and the parse blocks further down.
                            Out_Video_Bitrate = Setting_Line.Replace(Bit_rate2_STR, "")
                        ElseIf Setting_Line.IndexOf(Frame_rate_STR2) <> (-1) Then 'フレームレート

                            Out_Frame_rate = Setting_Line.Replace(Frame_rate_STR2, "")
                        ElseIf Setting_Line.IndexOf(Resolution2_STR) <> (-1) Then ' 解像度 ( tt )

                            ' Kept as the text that remains; unlike bit rate and frame rate, the
                            ' resolution is not parsed into a number.
                            Out_Resolution = Setting_Line.Replace(Resolution2_STR, "")
                        ElseIf Setting_Line.IndexOf(Display_aspect_ratio_STR2) <> (-1) Then '表示のアスペクト比

                            Out_Aspect_rate = Setting_Line.Replace(Display_aspect_ratio_STR2, "")
                        End If
                    Next

                    ' Cells(5) carries options that go straight into controls rather than fields,
                    ' except the quality level.
                    Setting_Lines = DataGridView1.SelectedRows(0).Cells(5).Value.Split(vbCrLf)

                    For Each Setting_Line As String In Setting_Lines
                        Setting_Line = Setting_Line.Replace(vbCr, "").Replace(vbLf, "")   ' CrLf文字、Cr文字、Lf文字を削除(文字列)

                        If Setting_Line.IndexOf(Letter_box_STR) <> (-1) Then   'レターボックス

                            ' Any value other than exactly Valid_STR, including an empty one,
                            ' unchecks CheckBox6. When the label is missing from the cell, the box
                            ' keeps its previous state.
                            If Setting_Line.Replace(Letter_box_STR, "") = Valid_STR Then
                                '有効です。
                                CheckBox6.Checked = True
                            Else
                                '無効です。
                                CheckBox6.Checked = False
                            End If
                        ElseIf Setting_Line.IndexOf(Magnification_Filter_STR) <> (-1) Then ' 倍率フィルタ

                            ' The remainder is compared with each button's caption in turn, and
                            ' the first equal caption is checked. When none matches, or the label
                            ' is absent, the buttons keep their previous state.
                            If Setting_Line.Replace(Magnification_Filter_STR, "") = RadioButton3.Text Then
                                '[1]
                                RadioButton3.Checked = True
                            ElseIf Setting_Line.Replace(Magnification_Filter_STR, "") = RadioButton4.Text Then
                                '[2]
                                RadioButton4.Checked = True
                            ElseIf Setting_Line.Replace(Magnification_Filter_STR, "") = RadioButton5.Text Then
                                '[3]
                                RadioButton5.Checked = True
                            ElseIf Setting_Line.Replace(Magnification_Filter_STR, "") = RadioButton6.Text Then
                                '[4]
                                RadioButton6.Checked = True
                            ElseIf Setting_Line.Replace(Magnification_Filter_STR, "") = RadioButton7.Text Then
                                '[5]
                                RadioButton7.Checked = True
                            End If
                        ElseIf Setting_Line.IndexOf(Quality_Level_STR) <> (-1) Then ' 品質レベル

                            ' Kept as text: Output_settings sets CheckBox3 from it, after this
                            ' loop and the audio one have read the row.
                            Out_Quality = Setting_Line.Replace(Quality_Level_STR, "")
                        End If
                    Next

                    ' Cells(6) holds the audio settings. Bit_rate2_STR is matched again here, but
                    ' this loop writes Out_Audio_Bitrate, so the video value read from Cells(4) is
                    ' untouched.
                    Setting_Lines = DataGridView1.SelectedRows(0).Cells(6).Value.Split(vbCrLf)

                    For Each Setting_Line As String In Setting_Lines
                        Setting_Line = Setting_Line.Replace(vbCr, "").Replace(vbLf, "")   ' CrLf文字、Cr文字、Lf文字を削除(文字列)

                        If Setting_Line.IndexOf(Sampling_rate2_STR) <> (-1) Then   'サンプリング周波数

                            Out_Sampling_rate = Setting_Line.Replace(Sampling_rate2_STR, "")
                        ElseIf Setting_Line.IndexOf(Bit_rate2_STR) <> (-1) Then 'ビットレート

                            Out_Audio_Bitrate = Setting_Line.Replace(Bit_rate2_STR, "")
                        ElseIf Setting_Line.IndexOf(Channel2_STR) <> (-1) Then 'チャンネル

                            Out_Channel = Setting_Line.Replace(Channel2_STR, "")
                        End If
                    Next

                    ' The ORG_STR marker is deleted from each value read from the row. A setting
                    ' holding only the marker becomes empty and is then filled from the source: '<
                    ' Original >' for the bit rate becomes '' and takes Sauce_Video_Bitrate, such
                    ' as '5 000 kb/s'. Out_Channel and Out_Quality are left as read.
                    Out_Video_Bitrate = Out_Video_Bitrate.Replace(ORG_STR, "")
                    Out_Frame_rate = Out_Frame_rate.Replace(ORG_STR, "")
                    Out_Resolution = Out_Resolution.Replace(ORG_STR, "")
                    Out_Aspect_rate = Out_Aspect_rate.Replace(ORG_STR, "")
                    ' Spaces go only after the marker is removed, because the default marker '<
                    ' Original >' contains spaces and would no longer match once they were gone.
                    Out_Aspect_rate = Out_Aspect_rate.Replace(" ", "")  'テキスト置換(文字列)
                    Out_Sampling_rate = Out_Sampling_rate.Replace(ORG_STR, "")
                    Out_Audio_Bitrate = Out_Audio_Bitrate.Replace(ORG_STR, "")

                    ' Each empty output value falls back to the source one. The source values may
                    ' be empty as well when the stream is absent, e.g. every video field for an
                    ' audio-only file.
                    If Out_Video_Bitrate = "" Then Out_Video_Bitrate = Sauce_Video_Bitrate
                    If Out_Frame_rate = "" Then Out_Frame_rate = Sauce_Frame_rate
                    ' Built from the stripped width and height; if the file gave neither, the
                    ' result is just 'x'.
                    If Out_Resolution = "" Then Out_Resolution = Sauce_Resolution_W & "x" & Sauce_Resolution_H
                    If Out_Aspect_rate = "" Then Out_Aspect_rate = Sauce_Aspect_rate
                    If Out_Sampling_rate = "" Then Out_Sampling_rate = Sauce_Sampling_rate
                    If Out_Audio_Bitrate = "" Then Out_Audio_Bitrate = Sauce_Audio_Bitrate

                    ' The bit rate is turned into a whole number of kb/s. A plain number parses
                    ' directly; otherwise spaces are removed and a 'kb/s' or 'Mb/s' suffix decides
                    ' the scale. '5 000 kb/s' becomes '5000kb/s', then '5000' and 5000, while
                    ' '12.5 Mb/s' becomes 12.5 times 1000, which is 12500. TryParse sets its
                    ' result to 0 when it fails, so unreadable text or another unit ends as 0
                    ' before clamping.
                    Dim Sauce_Video_Bitrate_D As Double
                    Sauce_Video_Bitrate_D = 0

                    ' In Visual Basic a String compared with Nothing is treated as empty, so both
                    ' tests ask the same thing and the block runs for any non-empty text. An empty
                    ' value skips the block and stays empty.
                    If Not Sauce_Video_Bitrate = Nothing Or Not Sauce_Video_Bitrate = "" Then
                        If Double.TryParse(Sauce_Video_Bitrate, Sauce_Video_Bitrate_D) Then
                            '文字列が数字を表しており、doubleの範囲内の場合

                        Else
                            '文字列が数字を表していない、
                            'またはdoubleの範囲を超える場合

                            Sauce_Video_Bitrate = Sauce_Video_Bitrate.Replace(" ", "")

                            If Sauce_Video_Bitrate.IndexOf("kb/s") > -1 Then
                                Sauce_Video_Bitrate = Sauce_Video_Bitrate.Replace("kb/s", "")

                                If Double.TryParse(Sauce_Video_Bitrate, Sauce_Video_Bitrate_D) Then
                                Else
                                End If
                            ElseIf Sauce_Video_Bitrate.IndexOf("Mb/s") > -1 Then
                                Sauce_Video_Bitrate = Sauce_Video_Bitrate.Replace("Mb/s", "")

                                If Double.TryParse(Sauce_Video_Bitrate, Sauce_Video_Bitrate_D) Then
                                    Sauce_Video_Bitrate_D = Sauce_Video_Bitrate_D * 1000
                                Else
                                End If
                            End If
                        End If

                        ' Clamped to NumericUpDown3's range so the value is one the spinner
                        ' accepts, and a parse result of 0 becomes the spinner's Minimum. The
                        ' source value is written back as plain digits, e.g. '5000', but is not
                        ' put into a control.
                        If Sauce_Video_Bitrate_D > CDbl(NumericUpDown3.Maximum) Then
                            Sauce_Video_Bitrate_D = CDbl(NumericUpDown3.Maximum)
                        ElseIf Sauce_Video_Bitrate_D < CDbl(NumericUpDown3.Minimum) Then
                            Sauce_Video_Bitrate_D = CDbl(NumericUpDown3.Minimum)
                        End If

                        ' Math.Round uses banker's rounding, so 2500.5 becomes 2500 and 2501.5
                        ' becomes 2502.
                        Sauce_Video_Bitrate_D = Math.Round(Sauce_Video_Bitrate_D)
                        Sauce_Video_Bitrate = Sauce_Video_Bitrate_D.ToString("0")
                    End If

                    ' The same conversion is applied to the row's video bit rate, which ends in
                    ' NumericUpDown3. After the fallback it may hold the source text, so both the
                    ' plain and the unit-suffixed forms occur here.
                    Dim Out_Video_Bitrate_D As Double
                    Out_Video_Bitrate_D = 0
                    If Not Out_Video_Bitrate = Nothing Or Not Out_Video_Bitrate = "" Then
                        If Double.TryParse(Out_Video_Bitrate, Out_Video_Bitrate_D) Then
                            '文字列が数字を表しており、doubleの範囲内の場合

                        Else
                            '文字列が数字を表していない、
                            'またはdoubleの範囲を超える場合

                            Out_Video_Bitrate = Out_Video_Bitrate.Replace(" ", "")

                            If Out_Video_Bitrate.IndexOf("kb/s") > -1 Then
                                Out_Video_Bitrate = Out_Video_Bitrate.Replace("kb/s", "")

                                If Double.TryParse(Out_Video_Bitrate, Out_Video_Bitrate_D) Then
                                Else
                                End If
                            ElseIf Out_Video_Bitrate.IndexOf("Mb/s") > -1 Then
                                Out_Video_Bitrate = Out_Video_Bitrate.Replace("Mb/s", "")

                                If Double.TryParse(Out_Video_Bitrate, Out_Video_Bitrate_D) Then
                                    Out_Video_Bitrate_D = Out_Video_Bitrate_D * 1000
                                Else
                                End If
                            End If
                        End If

                        If Out_Video_Bitrate_D > CDbl(NumericUpDown3.Maximum) Then
                            Out_Video_Bitrate_D = CDbl(NumericUpDown3.Maximum)
                        ElseIf Out_Video_Bitrate_D < CDbl(NumericUpDown3.Minimum) Then
                            Out_Video_Bitrate_D = CDbl(NumericUpDown3.Minimum)
                        End If

                        Out_Video_Bitrate_D = Math.Round(Out_Video_Bitrate_D)
                        Out_Video_Bitrate = Out_Video_Bitrate_D.ToString("0")
                        ' Setting Value outside Minimum to Maximum throws
                        ' ArgumentOutOfRangeException, which is why the clamp comes first.
                        ' Changing Value may run the spinner's change handler.
                        NumericUpDown3.Value = CDec(Out_Video_Bitrate_D)
                    End If

                    ' The source audio bit rate is converted with the same rules against
                    ' NumericUpDown4's range. '128kb/s' has no spaces left, fails the first parse,
                    ' drops 'kb/s' and becomes 128.
                    Dim Sauce_Audio_Bitrate_D As Double
                    Sauce_Audio_Bitrate_D = 0
                    If Not Sauce_Audio_Bitrate = Nothing Or Not Sauce_Audio_Bitrate = "" Then
                        If Double.TryParse(Sauce_Audio_Bitrate, Sauce_Audio_Bitrate_D) Then
                            '文字列が数字を表しており、doubleの範囲内の場合

                        Else
                            '文字列が数字を表していない、
                            'またはdoubleの範囲を超える場合

                            Sauce_Audio_Bitrate = Sauce_Audio_Bitrate.Replace(" ", "")

                            If Sauce_Audio_Bitrate.IndexOf("kb/s") > -1 Then
                                Sauce_Audio_Bitrate = Sauce_Audio_Bitrate.Replace("kb/s", "")

                                If Double.TryParse(Sauce_Audio_Bitrate, Sauce_Audio_Bitrate_D) Then
                                Else
                                End If
                            ElseIf Sauce_Audio_Bitrate.IndexOf("Mb/s") > -1 Then
                                Sauce_Audio_Bitrate = Sauce_Audio_Bitrate.Replace("Mb/s", "")

                                If Double.TryParse(Sauce_Audio_Bitrate, Sauce_Audio_Bitrate_D) Then
                                    Sauce_Audio_Bitrate_D = Sauce_Audio_Bitrate_D * 1000
                                Else
                                End If
                            End If
                        End If

                        If Sauce_Audio_Bitrate_D > CDbl(NumericUpDown4.Maximum) Then
                            Sauce_Audio_Bitrate_D = CDbl(NumericUpDown4.Maximum)
                        ElseIf Sauce_Audio_Bitrate_D < CDbl(NumericUpDown4.Minimum) Then
                            Sauce_Audio_Bitrate_D = CDbl(NumericUpDown4.Minimum)
                        End If

                        Sauce_Audio_Bitrate_D = Math.Round(Sauce_Audio_Bitrate_D)
                        Sauce_Audio_Bitrate = Sauce_Audio_Bitrate_D.ToString("0")
                        ' A new Value selects the source entry in ComboBox11, whose handler sets
                        ' Out_Audio_Bitrate to that entry, so the row's value is put back for the
                        ' block below.
                        Dim Out_Audio_Bitrate_Row As String = Out_Audio_Bitrate
                        NumericUpDown4.Value = CDec(Sauce_Audio_Bitrate_D)
                        Out_Audio_Bitrate = Out_Audio_Bitrate_Row
                    End If

                    ' The row's audio bit rate is converted last and written to NumericUpDown4
                    ' after the source value, so the spinner ends up showing the row's value, or
                    ' the source one when the row had none.
                    Dim Out_Audio_Bitrate_D As Double
                    Out_Audio_Bitrate_D = 0
                    If Not Out_Audio_Bitrate = Nothing Or Not Out_Audio_Bitrate = "" Then
                        If Double.TryParse(Out_Audio_Bitrate, Out_Audio_Bitrate_D) Then
                            '文字列が数字を表しており、doubleの範囲内の場合

                        Else
                            '文字列が数字を表していない、
                            'またはdoubleの範囲を超える場合

                            Out_Audio_Bitrate = Out_Audio_Bitrate.Replace(" ", "")

                            If Out_Audio_Bitrate.IndexOf("kb/s") > -1 Then
                                Out_Audio_Bitrate = Out_Audio_Bitrate.Replace("kb/s", "")

                                If Double.TryParse(Out_Audio_Bitrate, Out_Audio_Bitrate_D) Then
                                Else
                                End If
                            ElseIf Out_Audio_Bitrate.IndexOf("Mb/s") > -1 Then
                                Out_Audio_Bitrate = Out_Audio_Bitrate.Replace("Mb/s", "")

                                If Double.TryParse(Out_Audio_Bitrate, Out_Audio_Bitrate_D) Then
                                    Out_Audio_Bitrate_D = Out_Audio_Bitrate_D * 1000
                                Else
                                End If
                            End If
                        End If

                        If Out_Audio_Bitrate_D > CDbl(NumericUpDown4.Maximum) Then
                            Out_Audio_Bitrate_D = CDbl(NumericUpDown4.Maximum)
                        ElseIf Out_Audio_Bitrate_D < CDbl(NumericUpDown4.Minimum) Then
                            Out_Audio_Bitrate_D = CDbl(NumericUpDown4.Minimum)
                        End If

                        Out_Audio_Bitrate_D = Math.Round(Out_Audio_Bitrate_D)
                        Out_Audio_Bitrate = Out_Audio_Bitrate_D.ToString("0")
                        NumericUpDown4.Value = CDec(Out_Audio_Bitrate_D)
                    End If

                    ' The frame rate is reduced to a whole number. A plain number parses directly;
                    ' text with a space after its first character, such as '29.970 FPS', is cut at
                    ' the first space and '29.970' is parsed. The result is clamped to
                    ' NumericUpDown2's range and rounded, so 29.970 becomes 30 and 23.976 becomes
                    ' 24. Text in neither form ends as 0 and then the Minimum.
                    Dim Sauce_Frame_rate_D As Double
                    Sauce_Frame_rate_D = 0
                    If Not Sauce_Frame_rate = Nothing Or Not Sauce_Frame_rate = "" Then
                        If Double.TryParse(Sauce_Frame_rate, Sauce_Frame_rate_D) Then
                        ElseIf Sauce_Frame_rate.IndexOf(" "c) > 0 And Sauce_Frame_rate.IndexOf(" "c) < Sauce_Frame_rate.Length Then
                            Dim Frame_rate_Parts As String() = Sauce_Frame_rate.Split(" "c)
                            Sauce_Frame_rate = Frame_rate_Parts(0)

                            If Double.TryParse(Sauce_Frame_rate, Sauce_Frame_rate_D) Then
                            Else
                            End If
                        Else
                        End If
                        If Sauce_Frame_rate_D > CDbl(NumericUpDown2.Maximum) Then
                            Sauce_Frame_rate_D = CDbl(NumericUpDown2.Maximum)
                        ElseIf Sauce_Frame_rate_D < CDbl(NumericUpDown2.Minimum) Then
                            Sauce_Frame_rate_D = CDbl(NumericUpDown2.Minimum)
                        End If

                        Sauce_Frame_rate_D = Math.Round(Sauce_Frame_rate_D)
                        Sauce_Frame_rate = Sauce_Frame_rate_D.ToString("0")
                    End If

                    ' The same rules are applied to the row's frame rate, which may hold the
                    ' source text after the fallback.
                    Dim Out_Frame_rate_D As Double
                    Out_Frame_rate_D = 0
                    If Not Out_Frame_rate = Nothing Or Not Out_Frame_rate = "" Then
                        If Double.TryParse(Out_Frame_rate, Out_Frame_rate_D) Then
                        ElseIf Out_Frame_rate.IndexOf(" "c) > 0 And Out_Frame_rate.IndexOf(" "c) < Out_Frame_rate.Length Then
                            Dim Frame_rate_Parts As String() = Out_Frame_rate.Split(" "c)
                            Out_Frame_rate = Frame_rate_Parts(0)

                            If Double.TryParse(Out_Frame_rate, Out_Frame_rate_D) Then
                            Else
                            End If
                        Else
                        End If
                        If Out_Frame_rate_D > CDbl(NumericUpDown2.Maximum) Then
                            Out_Frame_rate_D = CDbl(NumericUpDown2.Maximum)
                        ElseIf Out_Frame_rate_D < CDbl(NumericUpDown2.Minimum) Then
                            Out_Frame_rate_D = CDbl(NumericUpDown2.Minimum)
                        End If

                        Out_Frame_rate_D = Math.Round(Out_Frame_rate_D)
                        Out_Frame_rate = Out_Frame_rate_D.ToString("0")
                        ' Only the output frame rate goes into NumericUpDown2; the source one
                        ' stays in Sauce_Frame_rate as digits.
                        NumericUpDown2.Value = CDec(Out_Frame_rate_D)
                    End If

                    If Sauce_Sampling_rate.IndexOf(" "c) > 0 And Sauce_Sampling_rate.IndexOf(" "c) < Sauce_Sampling_rate.Length Then
                        Dim Sampling_rate_Parts As String() = Sauce_Sampling_rate.Split(" "c)
                        Dim Sampling_rate_D As Double
                        Sampling_rate_D = 0
                        If Double.TryParse(Sampling_rate_Parts(0), Sampling_rate_D) Then
                            Sampling_rate_D = Sampling_rate_D * 1000
                        End If
                    End If

                    If Out_Sampling_rate.IndexOf(" "c) > 0 And Out_Sampling_rate.IndexOf(" "c) < Out_Sampling_rate.Length Then
                        Dim Sampling_rate_Parts As String() = Out_Sampling_rate.Split(" "c)
                        Dim Sampling_rate_D As Double
                        Sampling_rate_D = 0
                        If Double.TryParse(Sampling_rate_Parts(0), Sampling_rate_D) Then
                            Sampling_rate_D = Sampling_rate_D * 1000
                        End If
                    End If

                    ' Called only after every Sauce_ and Out_ field has been set from this file
                    ' and its row and the spinners have been loaded, so both calls see this
                    ' selection's values, with Output_settings running first.
                    Output_settings()

                    Output_settings_change()

                    ' The status bar shows the prefix and path only on success; the not-found
                    ' branch leaves its own text there instead.
                    ToolStripStatusLabel2.Text = Selected_files_STR & Selected_File

                    ' The cursor is reset here on success; each handler below resets it on
                    ' failure.
                    ListView1.Visible = True
                    Cursor = Cursors.Default

                End If
            Catch ex1 As FileNotFoundException
                ' FileNotFoundException derives from IOException, so its handler must come first;
                ' placed after, the IOException handler would take it and show the locked-file
                ' text.
                Cursor = Cursors.Default
                MessageBox.Show(FNF_Str & vbCrLf & ex1.Message, ERROR_Str, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex2 As IOException
                ' Any other IOException gets the locked-file text, followed by the exception's own
                ' message.
                Cursor = Cursors.Default
                MessageBox.Show(Locked_Str & vbCrLf & ex2.Message, ERROR_Str, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex3 As UnauthorizedAccessException
                ' UnauthorizedAccessException is not an IOException, so its position relative to
                ' that handler does not matter; it only has to precede the general one.
                Cursor = Cursors.Default
                MessageBox.Show(Permissions_Str & vbCrLf & ex3.Message, ERROR_Str, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex5 As Exception
                ' Catches everything else, e.g. a Win32Exception when the program cannot be
                ' started or an exception while converting a grid cell's value.
                Cursor = Cursors.Default
                MessageBox.Show(Error2_Str & vbCrLf & ex5.Message, ERROR_Str, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The list hidden while loading is shown again, after an error too.
                ListView1.Visible = True
            End Try
        End If

    End Sub

End Class
