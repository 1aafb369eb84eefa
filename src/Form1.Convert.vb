' Converts every file listed in DataGridView1 with ffmpeg, one row at a time. It is written to run
' off the UI thread: it checks BackgroundWorker1 for cancellation and sends control changes
' through Invoke. For each existing input it asks MediaInfo for the video frame count, loads
' output options through Get_Output_settings and picks an unused LANRELIA_ output name. When a
' magnification filter is chosen and the target width exceeds the source width, ffmpeg first
' upscales into a shared temp file, and that file then becomes the input of the main encode. Both
' ffmpeg runs read stderr line by line, turning "frame=" counts into a percentage, and each row
' ends with a success check on the output file and a record appended to the conversion log.
Imports System.ComponentModel
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full path of the file ffmpeg reads. It starts as the row's cell 7 and is replaced by the
    ''' temp file after a magnification pass.
    ''' </summary>
    Private InputFile As String
    ''' <summary>
    ''' Final output path, chosen so that it names a file that does not exist yet.
    ''' </summary>
    Private OutputFile As String
    ''' <summary>
    ''' Video frame count reported by MediaInfo, or 0 when its output is not an integer. A value of
    ''' 0 disables the percentage display.
    ''' </summary>
    Private FCount As Integer
    Private Video_Bit_rate As String
    Private Frame_rate As String
    Private Aspect_rate As String
    Private Video_codec_name As String
    Private Video_codec As String
    Private Audio_codec As String
    Private Audio_codec_name As String
    Private Sampling_rate As String
    Private Audio_Bit_rate As String
    Private Frame_minterpolate As String
    Private Letter_box As String
    Private Magnification_filter_name As String
    Private Extension As String
    Private Threads As String
    Private Rotate As String
    ''' <summary>
    ''' Written to every log record as-is.
    ''' </summary>
    Private Conversion_start_time As Date
    Private Conversion_results As String
    ''' <summary>
    ''' One start-info object shared by both ffmpeg runs of a row and by all rows; each run
    ''' overwrites FileName and Arguments.
    ''' </summary>
    Private psiProcInfo As ProcessStartInfo
    Private strFFCMD As String
    Private ffReader As StreamReader
    ''' <summary>
    ''' Last line read from ffmpeg's stderr. Nothing means the stream has ended, which the read
    ''' loops use as their exit signal.
    ''' </summary>
    Private strFFOUT As String
    Private currentFramestr As String
    ''' <summary>
    ''' Last frame number parsed from a "frame=" line, clamped to FCount when drawn.
    ''' </summary>
    Private currentFrameInt As Integer

    Friend WithEvents BackgroundWorker1 As BackgroundWorker
    Friend WithEvents StatusStrip1 As StatusStrip

    Private Sub Convert_video()

        Dim Msg As Integer
        Dim Msg15 As String
        ' Message and Msg_String are read at the same index: the position of the key in Message
        ' selects the translated text. When the key is absent, the English text in the Else branch
        ' is used. Every block below repeats this pattern.
        Msg = Array.IndexOf(Message, "Msg15")
        If Msg <> -1 Then
            Msg15 = Msg_String(Msg)
        Else
            Msg15 = "File not found."
        End If
        Dim Msg17 As String
        Msg = Array.IndexOf(Message, "Msg17")
        If Msg <> -1 Then
            Msg17 = Msg_String(Msg)
        Else
            Msg17 = "Error"
        End If
        Dim Msg68 As String
        Msg = Array.IndexOf(Message, "Msg68")
        If Msg <> -1 Then
            Msg68 = Msg_String(Msg)
        Else
            Msg68 = "File : "
        End If
        Dim Msg70 As String
        Msg = Array.IndexOf(Message, "Msg70")
        If Msg <> -1 Then
            Msg70 = Msg_String(Msg)
        Else
            Msg70 = "Retrieving media information ..."
        End If
        Dim Msg72 As String
        Msg = Array.IndexOf(Message, "Msg72")
        If Msg <> -1 Then
            Msg72 = Msg_String(Msg)
        Else
            Msg72 = "Encoding ..."
        End If
        Dim Msg73 As String
        Msg = Array.IndexOf(Message, "Msg73")
        If Msg <> -1 Then
            Msg73 = Msg_String(Msg)
        Else
            Msg73 = "Flame : "
        End If
        Dim Msg74 As String
        Msg = Array.IndexOf(Message, "Msg74")
        If Msg <> -1 Then
            Msg74 = Msg_String(Msg)
        Else
            Msg74 = "Outputting ..."
        End If
        Dim Msg75 As String
        Msg = Array.IndexOf(Message, "Msg75")
        If Msg <> -1 Then
            Msg75 = Msg_String(Msg)
        Else
            Msg75 = "lapsed time : "
        End If
        Dim Msg143 As String
        Msg = Array.IndexOf(Message, "Msg143")
        If Msg <> -1 Then
            Msg143 = Msg_String(Msg)
        Else
            Msg143 = "Number of conversion targets : "
        End If
        Dim Msg148 As String
        Msg = Array.IndexOf(Message, "Msg148")
        If Msg <> -1 Then
            Msg148 = Msg_String(Msg)
        Else
            Msg148 = "could not be converted."
        End If
        Dim Msg149 As String
        Msg = Array.IndexOf(Message, "Msg149")
        If Msg <> -1 Then
            Msg149 = Msg_String(Msg)
        Else
            Msg149 = "File Name : "
        End If
        Dim Msg186 As String
        Msg = Array.IndexOf(Message, "Msg186")
        If Msg <> -1 Then
            Msg186 = Msg_String(Msg)
        Else
            Msg186 = "Conversion in progress..."
        End If
        Dim Msg187 As String
        Msg = Array.IndexOf(Message, "Msg187")
        If Msg <> -1 Then
            Msg187 = Msg_String(Msg)
        Else
            Msg187 = "Writing..."
        End If
        Dim Msg188 As String
        Msg = Array.IndexOf(Message, "Msg188")
        If Msg <> -1 Then
            Msg188 = Msg_String(Msg)
        Else
            Msg188 = "Applying a magnification filter : "
        End If
        Dim Msg189 As String
        Msg = Array.IndexOf(Message, "Msg189")
        If Msg <> -1 Then
            Msg189 = Msg_String(Msg)
        Else
            Msg189 = "Finalizing..."
        End If
        Dim Msg190 As String
        Msg = Array.IndexOf(Message, "Msg190")
        If Msg <> -1 Then
            Msg190 = Msg_String(Msg)
        Else
            Msg190 = "Coefficient : "
        End If
        ' Each row of DataGridView1 is one conversion job.
        Dim Row As DataGridViewRow

        ' This lets the controls be read below from a thread other than the one that created
        ' them, without the cross-thread check throwing. What changes them runs through Invoke on
        ' their own thread: under Mono, drawing from two threads at once corrupts memory.
        Control.CheckForIllegalCrossThreadCalls = False
        For Each Row In DataGridView1.Rows

            ' Selects and scrolls to the current row so the job being worked on stays visible.
            Invoke(New MethodInvoker(Sub()
            Row.Selected = True
            DataGridView1.FirstDisplayedScrollingRowIndex = Row.Index
            End Sub))

            ' Cell 7 holds the input path. It is re-read for every row because a magnification
            ' pass overwrites InputFile.
            InputFile = Row.Cells(7).Value

            ' Counted for missing files too, so the "n / total" display and the log's No. field
            ' track rows rather than successful conversions.
            Conversion_Count += 1
            Invoke(New MethodInvoker(Sub()
            ToolStripStatusLabel1.Text = Msg143 & Conversion_Count.ToString & " / " & DataGridView1.Rows.Count.ToString
            End Sub))

            If File.Exists(InputFile) = False Then

                Invoke(New MethodInvoker(Sub()
                ' TextLength is converted to Boolean, so any nonzero length is True. A blank line
                ' separates entries only when the box already has text.
                If RichTextBox1.TextLength Then
                    RichTextBox1.Text = RichTextBox1.Text & vbNewLine
                End If

                RichTextBox1.Text = RichTextBox1.Text & vbNewLine &
                    Msg15 & Msg149 & InputFile
                End Sub))
            Else
                ' Shows which file is being examined before MediaInfo runs.
                Invoke(New MethodInvoker(Sub()
                ToolStripStatusLabel2.Text = Msg70 & " [ " & Msg68 & InputFile & " ]"
                End Sub))

                'Video File Information
                Invoke(New MethodInvoker(AddressOf V_File_Info))

                Dim strinfo As String
                Using pInfo As New Process()
                    pInfo.StartInfo.FileName = MediaInfo
                    ' With Quote as the double-quote, this produces --Output="Video;%FrameCount%"
                    ' "path", which makes MediaInfo print just the frame count of the video
                    ' stream.
                    pInfo.StartInfo.Arguments = String.Format(" --Output={0}Video;%FrameCount%{0} {0}{1}{0}",
                        Quote, InputFile)
                    pInfo.StartInfo.RedirectStandardOutput = True
                    pInfo.StartInfo.CreateNoWindow = True
                    pInfo.StartInfo.UseShellExecute = False
                    pInfo.Start()
                    ' The whole output is read before disposal, so only one value is ever parsed.
                    strinfo = pInfo.StandardOutput.ReadToEnd()
                    pInfo.Dispose()

                End Using


                ' TryParse tolerates the trailing newline, so "960" followed by a line break gives
                ' 960. Empty or non-numeric output leaves FCount at 0.
                If (Integer.TryParse(strinfo, FCount)) Then
                Else
                    FCount = 0
                End If


                'Output initial values
                Video_codec = ""
                Quality = ""
                Resolution = ""
                Resolution_W = ""
                Resolution_H = ""
                Frame_rate = ""
                Video_Bit_rate = ""
                Aspect_rate = ""
                Deinterlace = ""
                Frame_minterpolate = ""
                Letter_box = ""
                Magnification_filter_name = ""
                Rotate = ""

                Audio_codec = ""
                Channel = ""
                Audio_Bit_rate = ""
                Sampling_rate = ""

                ' Runs after the reset above. A field it does not fill stays empty and simply
                ' drops out of the ffmpeg command.
                Get_Output_settings()


                ' With no extension chosen, the input's own is kept. For example, clip.mkv
                ' produces a .mkv output.
                If Extension = "" Then
                    Extension = Path.GetExtension(InputFile)
                End If

                ' The first free name is used. If LANRELIA_001_clip.mp4 exists,
                ' LANRELIA_002_clip.mp4 is tried next, and so on.
                Dim o_no = 1
                Dim o_FileName = Path.GetFileNameWithoutExtension(InputFile)
                ' ToString("000") pads the counter, so 1 becomes "001" and 12 becomes "012"; past
                ' 999 the number simply grows to four digits.
                OutputFile = OutputPath & Path.DirectorySeparatorChar & "LANRELIA_" & o_no.ToString("000") & "_" & o_FileName & Extension

                Do While File.Exists(OutputFile)
                    o_no += 1
                    OutputFile = OutputPath & Path.DirectorySeparatorChar & "LANRELIA_" & o_no.ToString("000") & "_" & o_FileName & Extension
                Loop

                Dim myI_Name As String = Path.GetFileName(InputFile)
                If myI_Name.Length > 20 Then
                    ' Long names are shortened only for the status bar. A 30-character
                    ' "a_very_long_recording_name.mp4" shows as "a_very_lon....mp4".
                    myI_Name = myI_Name.Substring(0, 10) & "..." & Path.GetExtension(InputFile)
                End If

                Dim myO_Name As String = Path.GetFileName(OutputFile)
                If myO_Name.Length > 20 Then
                    myO_Name = myO_Name.Substring(0, 10) & "..." & Path.GetExtension(OutputFile)
                End If

                '経過時間の処理
                Dim sw As Stopwatch
                ' One stopwatch spans both ffmpeg runs, so the elapsed time shown during the main
                ' encode includes the magnification pass.
                sw = Stopwatch.StartNew()

                '動画のリサイズ,幅
                Dim VRs_W As Double = 0
                ' VRs_W is the target width and sYRes_W the source width. Each stays 0 when it
                ' cannot be parsed, and vResizeCoefficient defaults to a factor of 2.
                Dim sYRes_W As Double = 0
                Dim vResizeCoefficient As String = "2"

                '動画のリサイズ・一時ファイル
                Dim RsFile As String = OutputPath & Path.DirectorySeparatorChar & "Magnification_Temp" & Extension

                ' The temp name is the same for every row. ffmpeg is given no -y flag, so it would
                ' ask before overwriting; clearing a leftover file first avoids that.
                If File.Exists(RsFile) Then
                    File.Delete(RsFile)
                End If

                'Out_Resolution
                If Not (Out_Resolution.IndexOf("(") = 0) Then
                    ' Out_Resolution is expected in the form "label (WxH)". For "HD (1280x720)",
                    ' the part after "(" is "1280x720)", and the text before "x" gives a width of
                    ' 1280.
                    Dim MKOut_Resolution As String() = Out_Resolution.Split({"("}, StringSplitOptions.None)
                    If Not (MKOut_Resolution(1).IndexOf("x") = 0) Then
                        Dim Wh_Out As String() = MKOut_Resolution(1).Split({"x"}, StringSplitOptions.None)
                        ' A failed parse sets VRs_W to 0, which turns the magnification pass off
                        ' in the check below.
                        If (Double.TryParse(Wh_Out(0), VRs_W)) Then
                        End If
                    End If
                End If

                'sYRes_W
                If (Double.TryParse(Sauce_Resolution_W, sYRes_W)) Then
                End If

                ' The pass runs only when a filter is named and upscaling is actually needed. If
                ' the source width is 0 but the target is not, the pass still runs and keeps the
                ' factor of 2.
                If Not (Magnification_filter_name = "None") And (VRs_W > sYRes_W) Then

                    ' MagCom stays empty if the name matches none of the four buttons, and the
                    ' pass then runs with no video filter.
                    Dim MagCom As String = ""

                    ' The chosen filter is identified by comparing its stored name with the radio
                    ' button labels.
                    If Magnification_filter_name = RadioButton4.Text Then
                        If (VRs_W <> 0) And (sYRes_W <> 0) Then
                            ' The factor is the integer ratio, capped at 4. For 320 to 1280 the
                            ' ratio is exactly 4, which is not above 4, so it gives "3". A ratio
                            ' of 6 from 320 to 1920 gives "4", and 640 to 1280 gives "2".
                            If (VRs_W / sYRes_W) > 4 Then
                                vResizeCoefficient = "4"
                            ElseIf (VRs_W / sYRes_W) > 3 Then
                                vResizeCoefficient = "3"
                            Else
                                vResizeCoefficient = "2"
                            End If
                        End If
                        ' Scales the video by the chosen factor, converts it to yuv420p pixels and
                        ' copies the audio stream unchanged.
                        MagCom = " -vf xbr=n=" & vResizeCoefficient & " -pix_fmt yuv420p -c:a copy"

                    ElseIf Magnification_filter_name = RadioButton5.Text Then
                        If (VRs_W <> 0) And (sYRes_W <> 0) Then
                            If (VRs_W / sYRes_W) > 4 Then
                                vResizeCoefficient = "4"
                            ElseIf (VRs_W / sYRes_W) > 3 Then
                                vResizeCoefficient = "3"
                            Else
                                vResizeCoefficient = "2"
                            End If
                        End If
                        MagCom = " -vf hqx=n=" & vResizeCoefficient & " -pix_fmt yuv420p -c:a copy"

                    ElseIf Magnification_filter_name = RadioButton6.Text Then
                        ' Epx
                        If (VRs_W <> 0) And (sYRes_W <> 0) Then
                            ' Only factors 2 and 3 are chosen for this filter, so any ratio above
                            ' 3 gives "3".
                            If (VRs_W / sYRes_W) > 3 Then
                                vResizeCoefficient = "3"
                            Else
                                vResizeCoefficient = "2"
                            End If
                        End If
                        MagCom = " -vf epx=n=" & vResizeCoefficient & " -pix_fmt yuv420p -c:a copy"

                    ElseIf Magnification_filter_name = RadioButton7.Text Then
                        ' This filter has a fixed scale, so vResizeCoefficient stays "2" and is
                        ' used only in the status text.
                        MagCom = " -vf super2xsai -pix_fmt yuv420p -c:a copy"

                    End If

                    Invoke(New MethodInvoker(Sub()
                    ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Blocks
                    End Sub))

                    ' Only placeholders {0} and {5} through {8} appear in the format string. This
                    ' pass reads the input, applies MagCom and Threads, and writes RsFile; the
                    ' codec, quality, resolution and frame rate arguments are not used here.
                    strFFCMD = String.Format("-i {0}{5}{0} {7} {8} {0}{6}{0}",
                    Quote, Video_codec, Quality, Resolution, Frame_rate, InputFile, RsFile, MagCom, Threads)

                    'Start ffmpeg
                    psiProcInfo.FileName = ffmpeg

                    psiProcInfo.Arguments = strFFCMD

                    'Whether or not to use the shell technology to start the process.
                    'False indicates that the process is created directly from the executable file.
                    psiProcInfo.UseShellExecute = False

                    'Don't show the console ffmpeg is running in
                    psiProcInfo.WindowStyle = ProcessWindowStyle.Hidden

                    'ffmpeg writes to stderr as it processes, setting
                    'this will allow us to capture that in our app
                    psiProcInfo.RedirectStandardError = True

                    'ffmpeg also returns information on stdout at exit
                    'if you want to see that too, turn this on and read
                    'it accordingly
                    psiProcInfo.RedirectStandardOutput = True

                    'Don't create a console window for the ffmpeg console app
                    psiProcInfo.CreateNoWindow = True

                    'Necessary psiProcInfo into Process object
                    prcFFMPEG.StartInfo = psiProcInfo

                    'All set, run ffmpeg
                    prcFFMPEG.Start()

                    'Open up the ffmpeg stderror stream to begin picking up data
                    ffReader = prcFFMPEG.StandardError

                    'Get ffmpeg output as its working, looping until the process
                    'is finished

                    Do

                        ' Checked once per line read. Exit Sub leaves the whole method, so this
                        ' row gets no log record or temp cleanup and no later rows are processed.
                        If BackgroundWorker1.CancellationPending Then
                            BackgroundWorker_cancel = True
                            Exit Sub
                        End If

                        Invoke(New MethodInvoker(Sub()
                        ' Control_switch2 runs on the UI thread once for every stderr line.
                        Call Control_switch2()
                        End Sub))

                        ' ReadLine blocks until ffmpeg writes a line or closes stderr, and it
                        ' returns Nothing at end of stream.
                        strFFOUT = ffReader.ReadLine()

                        ' In Visual Basic, comparing a string with = Nothing treats Nothing as "",
                        ' so both tests reject the same two values.
                        If Not strFFOUT = Nothing And Not strFFOUT = "" Then
                            ' A line containing "Invalid argument" marks the row as failed in the
                            ' text box and leaves the loop early. WaitForExit below then waits for
                            ' ffmpeg to end.
                            If 0 <= (strFFOUT.IndexOf("Invalid argument")) Then
                                Invoke(New MethodInvoker(Sub()
                                If RichTextBox1.TextLength Then
                                    RichTextBox1.Text = RichTextBox1.Text & vbNewLine
                                End If
                                RichTextBox1.Text = RichTextBox1.Text & vbNewLine & Msg17 &
                                    " [ " & InputFile & " ]" & Msg148
                                End Sub))
                                Exit Do
                            Else
                                If strFFOUT.Contains("frame=") Then
                                    ' This assumes the line starts with "frame=". Characters 7 to
                                    ' 12 are the padded count, so "frame=  240 fps=30" gives "
                                    ' 240 " and then 240.
                                    currentFramestr = Mid(strFFOUT, 7, 6)
                                    currentFrameInt = CInt(currentFramestr)
                                End If
                            End If
                        End If

                        Invoke(New MethodInvoker(Sub()
                        ' An unknown frame count skips the bar update, so no division by zero
                        ' reaches it.
                        If Not FCount = 0 Then
                            If currentFrameInt > FCount Then
                                ' Clamping keeps the bar at or below 100. For example, if
                                ' MediaInfo reports 960 frames and ffmpeg reaches 962, the count
                                ' is drawn as 960, which is 100%.
                                currentFrameInt = FCount
                            End If
                            ' Int truncates the value, so 240 of 960 frames gives 25, and 1 of 3
                            ' frames gives 33.
                            ToolStripProgressBar1.Value = Int((currentFrameInt / FCount) * 100)
                        End If

                        '経過時間の処理
                        sw.Stop()

                        ' The stopwatch is paused while this UI update runs and restarted once
                        ' Invoke returns.
                        Dim ts As TimeSpan = sw.Elapsed
                        ' The fourth field is hundredths of a second, taken from milliseconds
                        ' divided by 10.
                        Dim elapsedTime As String = String.Format("{0:00}:{1:00}:{2:00}.{3:00}",
                            ts.Hours, ts.Minutes, ts.Seconds,
                            ts.Milliseconds / 10)

                        ToolStripStatusLabel2.Text = Msg72 & myI_Name & " / " &
                                Msg73 & currentFrameInt & " / " & FCount

                        ' With no percentage available, either because the count is reached or
                        ' because FCount is 0, the bar switches to marquee and the raw ffmpeg line
                        ' is shown instead.
                        If currentFrameInt < FCount Then
                            If ToolStripProgressBar1.ProgressBar.Style <> ProgressBarStyle.Blocks Then
                                ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Blocks
                            End If
                            ToolStripStatusLabel3.Text = Msg188 & Msg190 &
                                Space(2) & Magnification_filter_name & ": x" & vResizeCoefficient & Space(2) &
                                Int(currentFrameInt / FCount * 100).ToString & "% " &
                                Msg75 & elapsedTime

                        Else
                            If ToolStripProgressBar1.ProgressBar.Style <> ProgressBarStyle.Marquee Then
                                ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Marquee
                            End If
                            'write
                            ToolStripStatusLabel3.Text = Msg188 & Msg190 &
                                Space(2) & Magnification_filter_name & ": x" & vResizeCoefficient & Space(2) &
                                Msg75 & elapsedTime & strFFOUT
                        End If
                        ' Refresh repaints the strip at once, rather than waiting for the UI
                        ' thread to go idle.
                        StatusStrip1.Refresh()
                        End Sub))

                        'start timer
                        sw.Start()

                        ' Is Nothing, unlike = Nothing, is not true for a blank line, so only the
                        ' end of the stream ends the loop and ffmpeg never stalls on a full pipe.
                    Loop Until prcFFMPEG.HasExited And strFFOUT Is Nothing

                    ' Once the loop ends, the bar is drawn full whether or not the last frame line
                    ' reached FCount.
                    Invoke(New MethodInvoker(Sub()
                    ToolStripStatusLabel3.Text = Msg74

                    If ToolStripProgressBar1.ProgressBar.Style <> ProgressBarStyle.Blocks Then
                        ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Blocks
                    End If

                    If ToolStripProgressBar1.Value <> ToolStripProgressBar1.Maximum Then
                        ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
                    End If
                    End Sub))

                    '経過時間の処理
                    sw.Stop()

                    ' The loop may end early on "Invalid argument", so the code waits for the
                    ' process before Close. prcFFMPEG is reused for the next run.
                    prcFFMPEG.WaitForExit()
                    prcFFMPEG.Close()

                    'Magnification_filter
                    InputFile = RsFile
                    ' InputFile now names the temp file, so the main encode reads the magnified
                    ' video. The output name gains the filter name, as in
                    ' LANRELIA_<filter>_001_<name><ext>.
                    o_no = 1
                    OutputFile = OutputPath & Path.DirectorySeparatorChar & "LANRELIA_" & Magnification_filter_name & "_" & o_no.ToString("000") & "_" & o_FileName & Extension

                    Do While File.Exists(OutputFile)
                        o_no += 1
                        OutputFile = OutputPath & Path.DirectorySeparatorChar & "LANRELIA_" & Magnification_filter_name & "_" & o_no.ToString("000") & "_" & o_FileName & Extension
                    Loop

                Else
                    'non_Magnification_filter
                    Magnification_filter_name = RadioButton3.Text
                End If

                'Run Conversion
                Invoke(New MethodInvoker(Sub()
                ' Reached whether or not magnification ran. Without it, the filter name has just
                ' been set to RadioButton3's label, which is later logged.
                ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Blocks
                End Sub))

                ' The main command places the input, then every option string in order, then the
                ' output. An empty option only leaves extra spaces between arguments.
                strFFCMD = String.Format("-i {0}{1}{0} {3} {4} {5} {6} {7} {8} {9} {10} {11} {12} {13} {14} {15} {0}{2}{0}",
                    Quote, InputFile, OutputFile, Video_codec, Quality, Resolution, Frame_rate, Video_Bit_rate, Aspect_rate, Deinterlace, Rotate, Audio_codec, Channel, Audio_Bit_rate, Sampling_rate, Threads)

                'Start ffmpeg
                psiProcInfo.FileName = ffmpeg

                psiProcInfo.Arguments = strFFCMD

                'Whether or not to use the shell technology to start the process.
                'False indicates that the process is created directly from the executable file.
                psiProcInfo.UseShellExecute = False

                'Don't show the console ffmpeg is running in
                psiProcInfo.WindowStyle = ProcessWindowStyle.Hidden

                'ffmpeg writes to stderr as it processes, setting
                'this will allow us to capture that in our app
                psiProcInfo.RedirectStandardError = True

                'ffmpeg also returns information on stdout at exit
                'if you want to see that too, turn this on and read
                'it accordingly
                psiProcInfo.RedirectStandardOutput = True

                'Don't create a console window for the ffmpeg console app
                psiProcInfo.CreateNoWindow = True

                'Necessary psiProcInfo into Process object
                prcFFMPEG.StartInfo = psiProcInfo

                'All set, run ffmpeg
                prcFFMPEG.Start()

                'Open up the ffmpeg stderror stream to begin picking up data
                ffReader = prcFFMPEG.StandardError

                'Get ffmpeg output as its working, looping until the process
                'is finished
                Do

                    ' Same cancellation rule as in the magnification pass.
                    If BackgroundWorker1.CancellationPending Then
                        BackgroundWorker_cancel = True
                        Exit Sub
                    End If

                    Invoke(New MethodInvoker(Sub()
                    Call Control_switch2()
                    End Sub))

                    ' The reading and parsing rules below match those of the magnification loop.
                    strFFOUT = ffReader.ReadLine()

                    If Not strFFOUT = Nothing And Not strFFOUT = "" Then
                        If 0 <= (strFFOUT.IndexOf("Invalid argument")) Then
                            Invoke(New MethodInvoker(Sub()
                            If RichTextBox1.TextLength Then
                                RichTextBox1.Text = RichTextBox1.Text & vbNewLine
                            End If
                            RichTextBox1.Text = RichTextBox1.Text & vbNewLine & Msg17 &
                                " [ " & InputFile & " ]" & Msg148
                            End Sub))
                            Exit Do
                        Else
                            If strFFOUT.Contains("frame=") Then
                                ' Same fixed-position frame parsing as in the first pass.
                                currentFramestr = Mid(strFFOUT, 7, 6)
                                currentFrameInt = CInt(currentFramestr)
                            End If
                        End If
                    End If

                    Invoke(New MethodInvoker(Sub()
                    If Not FCount = 0 Then
                        If currentFrameInt > FCount Then
                            currentFrameInt = FCount
                        End If
                        ToolStripProgressBar1.Value = Int((currentFrameInt / FCount) * 100)
                    End If

                    '経過時間の処理
                    sw.Stop()

                    Dim ts As TimeSpan = sw.Elapsed
                    Dim elapsedTime As String = String.Format("{0:00}:{1:00}:{2:00}.{3:00}",
                                    ts.Hours, ts.Minutes, ts.Seconds,
                                    ts.Milliseconds / 10)

                    ToolStripStatusLabel2.Text = Msg72 & myI_Name & " / " &
                        Msg73 & currentFrameInt & " / " & FCount

                    ' During the main encode, the status shows the shortened output name with a
                    ' percentage, or a "writing" message followed by the raw ffmpeg line.
                    If currentFrameInt < FCount Then
                        If ToolStripProgressBar1.ProgressBar.Style <> ProgressBarStyle.Blocks Then
                            ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Blocks
                        End If
                        ToolStripStatusLabel3.Text = Msg186 & myO_Name & "..." &
                             Int(currentFrameInt / FCount * 100).ToString & "% " & Msg75 & elapsedTime

                    Else
                        If ToolStripProgressBar1.ProgressBar.Style <> ProgressBarStyle.Marquee Then
                            ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Marquee
                        End If

                        'write
                        ToolStripStatusLabel3.Text = Msg187 & strFFOUT

                    End If
                    StatusStrip1.Refresh()
                    End Sub))

                    'start timer
                    sw.Start()

                Loop Until prcFFMPEG.HasExited And strFFOUT Is Nothing

                ' Shows the finalizing message and fills the bar before waiting for ffmpeg to end.
                Invoke(New MethodInvoker(Sub()
                ToolStripStatusLabel3.Text = Msg189

                If ToolStripProgressBar1.ProgressBar.Style <> ProgressBarStyle.Blocks Then
                    ToolStripProgressBar1.ProgressBar.Style = ProgressBarStyle.Blocks
                End If

                If ToolStripProgressBar1.Value <> ToolStripProgressBar1.Maximum Then
                    ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
                End If
                End Sub))

                '経過時間の処理
                sw.Stop()

                ' The process is waited for before the output file is checked, so the file's final
                ' size is what gets measured.
                prcFFMPEG.WaitForExit()
                prcFFMPEG.Close()

                'Check output file size
                If File.Exists(OutputFile) Then
                    ' Success is judged only by the output file. A zero-length file is deleted and
                    ' counted as failed, a missing file is also failed, and anything else counts
                    ' as complete.
                    Dim fiD As FileInfo = New FileInfo(OutputFile)
                    If (fiD.Length = 0) Then
                        File.Delete(OutputFile)
                        Conversion_results = "Failed"
                        Conversion_Failed += 1
                    Else
                        Conversion_results = "Complete"
                        Conversion_Complete += 1
                    End If
                Else
                    Conversion_results = "Failed"
                    Conversion_Failed += 1
                End If

                'log
                Dim objWriter As New System.IO.StreamWriter(Application_Data_Path & ConversionLog, True, System.Text.Encoding.GetEncoding("UTF-8"))
                ' Appends one record per processed row to the log as key;value lines in UTF-8,
                ' ending with Status;0.
                objWriter.WriteLine("No.;" & Conversion_Count.ToString)
                objWriter.WriteLine("Conversion_start_time;" & Conversion_start_time)
                objWriter.WriteLine("Conversion_completion_time;" & DateTime.Now)
                ' After a magnification pass, InputFile holds RsFile, so the temp path is what
                ' gets logged here.
                objWriter.WriteLine("InputFile;" & InputFile)
                objWriter.WriteLine("OutputFile;" & OutputFile)
                objWriter.WriteLine("OutputPath;" & OutputPath)
                objWriter.WriteLine("Video_codec;" & Video_codec)
                objWriter.WriteLine("Video_codec_name;" & Video_codec_name)
                objWriter.WriteLine("Quality;" & Quality)
                objWriter.WriteLine("Video_Bit_rate;" & Video_Bit_rate)
                objWriter.WriteLine("Frame_rate;" & Frame_rate)
                ' Only whether a deinterlace option was set is recorded, not its value.
                If Not Deinterlace = "" Then
                    objWriter.WriteLine("Deinterlace;true")
                Else
                    objWriter.WriteLine("Deinterlace;false")
                End If
                ' Written without a key, as the bare option string.
                objWriter.WriteLine(Frame_minterpolate)
                objWriter.WriteLine("Letter box;" & Letter_box)
                ' After the branch above, this holds either the chosen filter or RadioButton3's
                ' label.
                If Not Magnification_filter_name = "" Then
                    objWriter.WriteLine("Magnification filter;" & Magnification_filter_name)
                End If
                objWriter.WriteLine("Audio_codec;" & Audio_codec)
                objWriter.WriteLine("Audio_codec_name;" & Audio_codec_name)
                objWriter.WriteLine("Sampling_rate;" & Sampling_rate)
                objWriter.WriteLine("Audio_Bit_rate;" & Audio_Bit_rate)
                objWriter.WriteLine("Channel;" & Channel)
                ' Records the state of CheckBox5 and CheckBox4 under the Open_Folder and Shutdown
                ' keys.
                If CheckBox5.Checked = True Then
                    objWriter.WriteLine("Open_Folder;true")
                Else
                    objWriter.WriteLine("Open_Folder;false")
                End If
                If CheckBox4.Checked = True Then
                    objWriter.WriteLine("Shutdown;true")
                Else
                    objWriter.WriteLine("Shutdown;false")
                End If

                objWriter.WriteLine("Conversion_results;" & Conversion_results)
                objWriter.WriteLine("Status;0")

                ' Close flushes the record to disk before the next row starts.
                objWriter.Close()

                'Magnification_filter
                If File.Exists(RsFile) Then
                    ' The temp file is removed only after the log is written. A cancelled row
                    ' leaves it in place until the next row deletes it before its own pass.
                    File.Delete(RsFile)
                End If
            End If
        Next
    End Sub

End Class
