''' <summary>
''' Tests for conversion runs of Form1. Convert sets the output folder and calls Convert_start by
''' name. It then waits for RunWorkerCompleted while a Dialog_Closer closes the dialogs that come up
''' and records their captions. Each test checks the files written, the private counters read
''' through Field, and the records of the conversion log in Application_Data_Path. Media_Info reads
''' properties of the outputs. Settings are chosen per row by calling Click_Row before changing a
''' control.
''' </summary>
Public Class ConvertTests

    ''' <summary>
    ''' Starts a run into Folder as the Convert command does once its folder is chosen, and waits
    ''' until the run has ended and its summary was closed. Returns the captions of the closed dialogs.
    ''' </summary>
    Private Shared Function Convert(Form As Form1, Folder As String, Optional While_Running As Action = Nothing) As List(Of String)
        Dim Run_Done As Boolean = False
        ' The handler closes over this call's own Run_Done, so a second Convert on the same form
        ' waits for its own run.
        AddHandler Form.BackgroundWorker1.RunWorkerCompleted, Sub() Run_Done = True
        Set_Field(Form, "OutputPath", Folder)
        Using Closer As New Dialog_Closer()
            Run(Form, "Convert_start")
            ' Runs after the start but before the wait, so a test can act while the run is still
            ' going, for example to cancel it.
            If While_Running IsNot Nothing Then While_Running()
            Pump_Until(Function() Run_Done)
            Return Closer.Closed
        End Using
    End Function

    Private Shared Function Log_Records() As Integer
        Dim Log As String = Application_Data_Path & ConversionLog
        ' Each record starts with "No.;", so this counts records; with no log file yet it gives 0.
        Return If(File.Exists(Log), File.ReadAllLines(Log).Count(Function(Line) Line.StartsWith("No.;")), 0)
    End Function

    <Fact>
    Public Sub Converting_writes_one_file_and_one_log_record_per_video()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2))
            Dim Folder As String = Temp_Folder("out")
            ' Outputs are named "LANRELIA_", a three-digit number, "_" and the source name.
            Assert.Equal({"Conversion complete"}, Convert(Form, Folder))
            Assert.True(File.Exists(Path.Combine(Folder, "LANRELIA_001_clipA.mp4")))
            Assert.True(File.Exists(Path.Combine(Folder, "LANRELIA_001_clipB.mp4")))
            Assert.Equal(2, Field(Form, "Conversion_Count"))
            Assert.Equal(2, Field(Form, "Conversion_Complete"))
            Assert.Equal(0, Field(Form, "Conversion_Failed"))
            Assert.Equal(2, Log_Records())
            Assert.Contains("Conversion_results;Complete", File.ReadAllText(Application_Data_Path & ConversionLog))
            Assert.True(Form.ToolStripButton5.Enabled)

            ' A second run into the same folder takes the next free number.
            Convert(Form, Folder)
            ' The first run used 001 in this folder, so the next free number is 002.
            Assert.True(File.Exists(Path.Combine(Folder, "LANRELIA_002_clipA.mp4")))
        End Using
    End Sub

    <Fact>
    Public Sub Each_video_is_converted_with_its_own_settings()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2))
            Click_Row(Form, 0)
            Form.ComboBox6.SelectedItem = "VGA (640x480)"
            Form.ComboBox12.SelectedItem = "22050"
            ' libx265 writes a blank line to standard error before ffmpeg ends.
            Click_Row(Form, 1)
            Form.ComboBox8.SelectedItem = "libx265"
            ' The settings were set one row at a time, and the outputs must still differ per row
            ' after all rows are selected.
            Form.DataGridView1.SelectAll()
            Dim Folder As String = Temp_Folder("out")
            Convert(Form, Folder)

            Dim Output As String = Path.Combine(Folder, "LANRELIA_001_clipA.mp4")
            Assert.Equal("640x480", Media_Info(Output, "Video;%Width%x%Height%"))
            Assert.Equal("22050", Media_Info(Output, "Audio;%SamplingRate%"))
            Assert.Equal("640x360 HEVC", Media_Info(Path.Combine(Folder, "LANRELIA_001_clipB.mp4"), "Video;%Width%x%Height% %Format%"))
            ' strFFOUT must be left Nothing once the run ends.
            Assert.Null(Field(Form, "strFFOUT"))
            Assert.Contains("Sampling_rate;-ar 22050", File.ReadAllText(Application_Data_Path & ConversionLog))
        End Using
    End Sub

    <Fact>
    Public Sub A_quality_level_and_a_channel_count_reach_ffmpeg_beside_a_bit_rate()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2))
            Click_Row(Form, 0)
            Form.ComboBox10.SelectedItem = "500"
            Click_Row(Form, 1)
            Form.CheckBox3.Checked = True
            Form.ComboBox13.SelectedItem = "1 channel"
            Dim Folder As String = Temp_Folder("out")
            Convert(Form, Folder)

            ' Splitting on "No.;" gives one piece per record; Records(0) is expected to be clipA's
            ' and Records(1) clipB's.
            Dim Records As String() = File.ReadAllText(Application_Data_Path & ConversionLog).Split({"No.;"}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Contains("Video_Bit_rate;-b:v 500k", Records(0))
            ' CheckBox3 adds -crf 23 next to the bit rate, and cell 5 of the row shows the same
            ' level.
            Assert.Contains("Quality;-crf 23", Records(1))
            Assert.Contains("Channel;-ac 1", Records(1))
            Assert.Equal("1", Media_Info(Path.Combine(Folder, "LANRELIA_001_clipB.mp4"), "Audio;%Channels%"))
            Assert.Contains("Quality Level Adjustment : 23", Form.DataGridView1.Rows(1).Cells(5).Value)
        End Using
    End Sub

    <Fact>
    Public Sub A_magnification_filter_runs_its_own_pass()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"))
            Click_Row(Form, 0)
            Form.ComboBox6.SelectedItem = "VGA (640x480)"
            ' RadioButton4 chooses xBR. The output then gets "xBR_" after "LANRELIA_", and the
            ' intermediate Magnification_Temp.mp4 must be gone.
            Form.RadioButton4.Checked = True
            Dim Folder As String = Temp_Folder("out")
            Convert(Form, Folder)

            Dim Output As String = Path.Combine(Folder, "LANRELIA_xBR_001_clipA.mp4")
            Assert.True(File.Exists(Output))
            Assert.False(File.Exists(Path.Combine(Folder, "Magnification_Temp.mp4")))
            Assert.Equal("640x480", Media_Info(Output, "Video;%Width%x%Height%"))
            Assert.Contains("Magnification filter;xBR", File.ReadAllText(Application_Data_Path & ConversionLog))
        End Using
    End Sub

    <Fact>
    Public Sub A_missing_input_is_counted_and_logged_and_the_run_goes_on()
        Using Form As Form1 = Start_Form()
            Dim Gone As String = Path.Combine(Temp_Folder("gone"), "gone.mp4")
            ' The copy is deleted only after it was added, so its row exists but the file is
            ' missing at conversion time.
            File.Copy(Clip("clipA.mp4"), Gone)
            Add_Videos(Form, Gone, Clip("clipB.mp4", "640x360", 30, Channels:=2))
            File.Delete(Gone)
            Dim Folder As String = Temp_Folder("out")
            Convert(Form, Folder)

            Assert.Equal(2, Field(Form, "Conversion_Count"))
            Assert.Equal(1, Field(Form, "Conversion_Complete"))
            Assert.Contains("File not found.File Name : " & Gone, Form.RichTextBox1.Text)
            Assert.True(File.Exists(Path.Combine(Folder, "LANRELIA_001_clipB.mp4")))
            ' The missing video gets no record, only its message.
            Assert.Equal(1, Log_Records())
        End Using
    End Sub

    <Fact>
    Public Sub Cancelling_stops_the_run_and_its_ffmpeg()
        Using Form As Form1 = Start_Form()
            ' The 120-second clip keeps ffmpeg busy long enough to be cancelled mid-run.
            Add_Videos(Form, Clip("long.mp4", "640x360", 25, Seconds:=120), Clip("clipA.mp4"))
            Dim Folder As String = Temp_Folder("out")
            Dim Running_Before As Integer = Process.GetProcessesByName("ffmpeg").Length
            Convert(Form, Folder, Sub()
                                      ' " / " in the status label shows that the run is under way
                                      ' before ToolStripButton6 cancels it.
                                      Pump_Until(Function() Form.ToolStripStatusLabel2.Text.Contains(" / "))
                                      Run(Form, "ToolStripButton6_Click", Form.ToolStripButton6, EventArgs.Empty)
                                  End Sub)

            Assert.True(Field(Form, "BackgroundWorker_cancel"))
            ' Only the first video was started, and no record was written.
            Assert.Equal(1, Field(Form, "Conversion_Count"))
            Assert.Equal(0, Log_Records())
            ' The ffmpeg of the cancelled run must have ended, so the count falls back to what it
            ' was before.
            Assert.Equal(Running_Before, Process.GetProcessesByName("ffmpeg").Length)
            Assert.True(Form.ToolStripButton5.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub When_done_the_countdown_runs_shutdown_or_restart()
        Using Form As Form1 = Start_Form()
            ' Deleting the log first leaves only this test's lines in it.
            File.Delete("shutdown.log")
            Add_Videos(Form, Clip("clipA.mp4"))
            Form.CheckBox4.Checked = True
            Convert(Form, Temp_Folder("out"))
            ' Form6 reads its owner's RadioButton2 to choose "/r /t 0" over "/s /t 0", so the
            ' second run is expected to log a restart.
            Form.RadioButton2.Checked = True
            Convert(Form, Temp_Folder("out"))

            Pump_Until(Function() File.Exists("shutdown.log") AndAlso File.ReadAllLines("shutdown.log").Length = 2, 10)
            Assert.Equal({"/s /t 0", "/r /t 0"}, File.ReadAllLines("shutdown.log"))
        End Using
    End Sub

End Class
