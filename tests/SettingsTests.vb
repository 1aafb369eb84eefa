''' <summary>
''' Drives Form1's settings controls through the Host helpers and checks two results: the text
''' written into the selected row's cells, and the ffmpeg option strings that the private
''' Get_Output_settings method leaves in the form's private fields. Each test starts its own form
''' with Start_Form and disposes it through Using. Clips come from Host.Clip, so clipB.mp4 is made
''' once and then reused by the tests that ask for it. In each test, videos are added and a row is
''' clicked before any control is changed.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub Each_setting_reaches_the_row_and_becomes_an_ffmpeg_option()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipB.mp4", "640x360", 30, Channels:=2))
            ' Row 0 is selected through the click handler before any control changes, and the
            ' cells read below are row 0's.
            Click_Row(Form, 0)

            ' Values kept from the source give no option.
            Run(Form, "Get_Output_settings")
            ' With nothing changed yet, each of these ten option fields must come out as the empty
            ' string.
            For Each Name As String In {"Resolution", "Frame_rate", "Video_Bit_rate", "Quality", "Aspect_rate", "Channel", "Audio_Bit_rate", "Sampling_rate", "Deinterlace", "Rotate"}
                Assert.Equal("", Field(Form, Name))
            Next
            ' GroupBox2 starts disabled here and is asserted enabled once the settings below are
            ' made.
            Assert.False(Form.GroupBox2.Enabled)

            ' No call is made between these assignments and the cell asserts, so the row text is
            ' updated by the controls' own change events and not by Get_Output_settings.
            Form.ComboBox8.SelectedItem = "libx265"
            Form.ComboBox6.SelectedItem = "HD (1280x720)"
            Form.ComboBox7.SelectedItem = "25"
            Form.ComboBox10.SelectedItem = "3000"
            Form.CheckBox1.Checked = True
            Form.CheckBox7.Checked = True
            Form.RadioButton4.Checked = True
            Form.ComboBox11.SelectedItem = "192"
            Form.ComboBox12.SelectedItem = "48000"
            Form.ComboBox13.SelectedItem = "2 channels"

            ' As the asserts show, cell 4 holds the video settings, cell 5 the filters and cell 6
            ' the audio settings.
            Dim Row As DataGridViewRow = Form.DataGridView1.Rows(0)
            Assert.Contains("Video codec : libx265", Row.Cells(4).Value)
            Assert.Contains("Resolution : HD (1280x720)", Row.Cells(4).Value)
            Assert.Contains("Frame rate : 25", Row.Cells(4).Value)
            Assert.Contains("Bit rate : 3000", Row.Cells(4).Value)
            Assert.Contains("Deinterlace : Valid", Row.Cells(5).Value)
            Assert.Contains("Rotate : Valid (90)", Row.Cells(5).Value)
            Assert.Contains("Magnification Filter : xBR", Row.Cells(5).Value)
            Assert.Contains("Channel : 2 channels", Row.Cells(6).Value)
            Assert.Contains("Bit rate : 192", Row.Cells(6).Value)
            Assert.Contains("Sampling rate : 48000", Row.Cells(6).Value)
            Assert.True(Form.GroupBox2.Enabled)

            ' Worked mapping: "HD (1280x720)" becomes "-s 1280x720", "3000" gains a k as "-b:v
            ' 3000k", "192" becomes "-b:a 192k", 25 becomes an fps filter, and the rotation of 90
            ' shown in the row becomes transpose=1.
            Run(Form, "Get_Output_settings")
            Assert.Equal("-c:v libx265", Field(Form, "Video_codec"))
            Assert.Equal("-s 1280x720", Field(Form, "Resolution"))
            Assert.Equal("-filter:v fps=25", Field(Form, "Frame_rate"))
            Assert.Equal("-b:v 3000k", Field(Form, "Video_Bit_rate"))
            Assert.Equal("-vf ""yadif=0:-1""", Field(Form, "Deinterlace"))
            Assert.Equal("-vf transpose=1", Field(Form, "Rotate"))
            Assert.Equal("xBR", Field(Form, "Magnification_filter_name"))
            Assert.Equal("-ac 2", Field(Form, "Channel"))
            Assert.Equal("-b:a 192k", Field(Form, "Audio_Bit_rate"))
            Assert.Equal("-ar 48000", Field(Form, "Sampling_rate"))

            ' Letter box, quality level, frame interpolation and the "0" entries.
            Form.CheckBox6.Checked = True
            Form.CheckBox3.Checked = True
            Form.CheckBox2.Checked = True
            Form.ComboBox11.SelectedItem = "0"
            Form.ComboBox12.SelectedItem = "0"
            Form.ComboBox3.SelectedItem = "4:3"
            ' Setting a quality level empties Video_Bit_rate and gives "-crf 23". Frame
            ' interpolation turns the fps filter into minterpolate, and each "0" entry gives no
            ' option at all.
            Run(Form, "Get_Output_settings")
            Assert.Equal("-aspect 4:3", Field(Form, "Aspect_rate"))
            ' The resolution option becomes a filter chain. trunc(x/2)*2 rounds the scaled width
            ' down to an even number, so 481 becomes 480.
            Assert.StartsWith("-vf ""yadif=deint=interlaced, scale=w=trunc(ih*dar/2)*2", Field(Form, "Resolution"))
            ' The pad centres the picture in 1280x720; a 960-wide picture gets (1280-960)/2 = 160
            ' pixels on each side.
            Assert.Contains("pad=w=1280:h=720:x=(ow-iw)/2:y=(oh-ih)/2", Field(Form, "Resolution"))
            Assert.Equal("-crf 23", Field(Form, "Quality"))
            Assert.Equal("", Field(Form, "Video_Bit_rate"))
            Assert.Equal("-vf minterpolate=25", Field(Form, "Frame_rate"))
            Assert.Equal("", Field(Form, "Audio_Bit_rate"))
            Assert.Equal("", Field(Form, "Sampling_rate"))
        End Using
    End Sub

    <Fact>
    Public Sub ComboBox_Sort_orders_by_number_keeps_the_marker_and_drops_text()
        Using Form As Form1 = Start_Form()
            Form.ComboBox7.Items.AddRange(New Object() {"60", "25  < Original >", "abc", "120", "30", "29.97"})
            ' The arguments are the combo, its item count and the text to select. Items sort by
            ' their leading number, so "25  < Original >" sorts as 25, and "abc" is dropped.
            Run(Form, "ComboBox_Sort", Form.ComboBox7, Form.ComboBox7.Items.Count, "60")
            Assert.Equal(New Object() {"25  < Original >", "29.97", "30", "60", "120"}, Form.ComboBox7.Items.Cast(Of Object).ToArray())
            Assert.Equal("60", Form.ComboBox7.Text)

            ' "24" is not in the list, so the first item is selected instead.
            Run(Form, "ComboBox_Sort", Form.ComboBox7, Form.ComboBox7.Items.Count, "24")
            Assert.Equal(0, Form.ComboBox7.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub The_resolution_list_holds_only_what_the_codec_can_encode()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipB.mp4", "640x360", 30, Channels:=2))
            Click_Row(Form, 0)
            ' With the source's codec, the list reaches 8K.
            Assert.Contains("8K UHD (7680x4320)", Form.ComboBox6.Items.Cast(Of String))

            Form.ComboBox4.SelectedItem = "MPEG-2"
            Assert.Contains("Video codec name : MPEG-2", Form.DataGridView1.Rows(0).Cells(4).Value)
            ' The row is clicked again before the list is read, so the list reflects MPEG-2, which
            ' stops at FHD.
            Click_Row(Form, 0)
            Assert.Contains("FHD (1920x1080)", Form.ComboBox6.Items.Cast(Of String))
            Assert.DoesNotContain("QHD (2560x1440)", Form.ComboBox6.Items.Cast(Of String))

            ' A typed codec name has no limit, so another aspect ratio than the source's lists
            ' nothing, and the row is still loaded.
            Form.ComboBox4.Text = "HEVC"
            Form.ComboBox3.SelectedItem = "4:3"
            ' Any dialog that opens is closed and recorded, so an empty Closed list shows that
            ' loading the row raised none.
            Using Closer As New Dialog_Closer()
                Click_Row(Form, 0)
                Application.DoEvents()
                Assert.Empty(Closer.Closed)
            End Using
            Assert.Empty(Form.ComboBox6.Items)
            ' A frame rate choice still reaches the row's cell, which shows the row stayed loaded
            ' despite the empty resolution list.
            Form.ComboBox7.SelectedItem = "24"
            Assert.Contains("Frame rate : 24", Form.DataGridView1.Rows(0).Cells(4).Value)
        End Using
    End Sub

    <Fact>
    Public Sub A_row_keeps_its_audio_bit_rate_after_a_row_from_the_same_source()
        Using Form As Form1 = Start_Form()
            ' The two clips are made with identical size, rate and channels.
            Add_Videos(Form, Clip("clipB.mp4", "640x360", 30, Channels:=2), Clip("clipC.mp4", "640x360", 30, Channels:=2))
            ' Chosen in the list as a user does, with the list focused.
            Form.TabControl1.SelectedTab = Form.TabPage3
            Click_Row(Form, 0)
            Form.ComboBox11.Focus()
            Form.ComboBox11.SelectedItem = "96"
            Click_Row(Form, 1)
            Form.ComboBox11.Focus()
            Form.ComboBox11.SelectedItem = "192"
            ' Coming back to row 0 must show its own 96 and not the 192 just chosen for row 1.
            Click_Row(Form, 0)
            Assert.Equal(96D, Form.NumericUpDown4.Value)
            Assert.Contains("Bit rate : 96", Form.DataGridView1.Rows(0).Cells(6).Value)
        End Using
    End Sub

    <Fact>
    Public Sub A_typed_audio_bit_rate_beyond_its_box_is_held_at_the_box_limit()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"))
            Click_Row(Form, 0)
            Form.TabControl1.SelectedTab = Form.TabPage3
            Form.ComboBox11.Focus()
            Form.ComboBox11.Text = "10000"
            ' 10000 is beyond the box, and the box ends at 9999.
            Assert.Equal(9999D, Form.NumericUpDown4.Value)
        End Using
    End Sub

    <Fact>
    Public Sub Copied_settings_are_pasted_into_the_selected_rows()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2))
            Click_Row(Form, 0)
            Form.ComboBox6.SelectedItem = "VGA (640x480)"
            Form.ComboBox13.SelectedItem = "2 channels"
            Form.ComboBox5.SelectedItem = "Opus"
            Assert.Contains("Audio codec name : Opus", Form.DataGridView1.Rows(0).Cells(6).Value)
            ' Paste stays disabled until ToolStripButton9 copies the settings.
            Assert.False(Form.ToolStripButton10.Enabled)
            Run(Form, "ToolStripButton9_Click", Form.ToolStripButton9, EventArgs.Empty)
            Assert.True(Form.ToolStripButton10.Enabled)

            Click_Row(Form, 1)
            Run(Form, "ToolStripButton10_Click", Form.ToolStripButton10, EventArgs.Empty)
            ' Cells 4 to 6 of row 1 must equal row 0's after the paste.
            For c As Integer = 4 To 6
                Assert.Equal(Form.DataGridView1.Rows(0).Cells(c).Value, Form.DataGridView1.Rows(1).Cells(c).Value)
            Next
            ' With row 1 selected, the options now carry row 0's choices.
            Run(Form, "Get_Output_settings")
            Assert.Equal("-s 640x480", Field(Form, "Resolution"))
            Assert.Equal("-ac 2", Field(Form, "Channel"))
        End Using
    End Sub

End Class
