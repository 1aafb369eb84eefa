''' <summary>
''' Tests for adding videos to Form1 and clicking their grid rows. Each test opens the form with
''' Start_Form, feeds paths to Add_Videos, and then checks three places: the rows of DataGridView1,
''' the messages in RichTextBox1 and the settings controls. Clip makes the sample media, with
''' optional size, frame rate and channel count. Private fields are read by name through Field.
''' Click_Row or the grid's protected mouse methods, called through Run, select a row the way the
''' user would.
''' </summary>
Public Class AddVideoTests

    <Fact>
    Public Sub Adding_lists_the_videos_with_details_and_thumbnails_and_refuses_the_rest()
        Using Form As Form1 = Start_Form()
            Dim Missing As String = Path.Combine(Temp_Folder("missing"), "gone.mp4")
            ' Tone is made with an empty Size, and the form refuses it as corrupt or unsupported,
            ' as checked below.
            Dim Tone As String = Clip("tone.m4a", Size:="")
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2), Missing, Tone)

            ' Only the two readable clips get rows, so InpErr ends at 2: one for the missing path
            ' and one for Tone.
            Assert.Equal(2, Form.DataGridView1.Rows.Count)
            ' The test expects rows in the order the paths were passed, so index 1 is clipB.
            Dim Row As DataGridViewRow = Form.DataGridView1.Rows(1)
            Assert.Contains("File Name : clipB.mp4", Row.Cells(1).Value)
            Assert.Contains("Video Format : AVC", Row.Cells(2).Value)
            Assert.Contains("Width x Height : 640 pixels x 360 pixels", Row.Cells(2).Value)
            Assert.Contains("Channel : 2 channels", Row.Cells(3).Value)
            ' Cell 7 holds the full source path, while cell 1 shows only the file name.
            Assert.Equal(Clip("clipB.mp4"), Row.Cells(7).Value)
            For Each Added As DataGridViewRow In Form.DataGridView1.Rows
                ' "*" marks a row whose thumbnail was made; the next test expects "#" when the
                ' placeholder stays.
                Assert.Equal("*", Added.Cells(8).Value)
                Assert.IsAssignableFrom(Of Drawing.Image)(Added.Cells(0).Value)
            Next
            Assert.Contains("File not found ...File Name : " & Missing, Form.RichTextBox1.Text)
            Assert.Contains("Corrupt or unsupported file...File Name : " & Tone, Form.RichTextBox1.Text)
            Assert.Equal(2, Field(Form, "InpErr"))
            Assert.True(Form.ToolStripButton5.Enabled)
            Assert.True(Form.TabPage1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub A_clip_too_short_for_a_thumbnail_keeps_the_placeholder_and_frees_the_file()
        Using Form As Form1 = Start_Form()
            ' Its one frame lies before the seek point, so ffmpeg writes an empty thumbnail file.
            Dim One_Frame As String = Path.Combine(Temp_Folder("one"), "one.mp4")
            ' One testsrc frame at 320x240 with a one-second sine track.
            Tool("ffmpeg", "-v error -f lavfi -i testsrc=size=320x240 -f lavfi -i sine -frames:v 1 -t 1 -pix_fmt yuv420p """ & One_Frame & """")
            Add_Videos(Form, One_Frame)

            Assert.Equal("#", Form.DataGridView1.Rows(0).Cells(8).Value)
            ' The thumbnail name is the base name, "_", the path's GetHashCode as eight uppercase
            ' hex digits, and ".PNG", inside TempFolder.
            Dim Thumbnail As String = Path.Combine(TempFolder, "one_" & One_Frame.GetHashCode().ToString("X8") & ".PNG")
            Assert.Equal(0, New FileInfo(Thumbnail).Length)
            ' Opening with FileShare.None throws if any handle to the file is still open, so
            ' reaching End Using shows that the form released it.
            Using Exclusive As New FileStream(Thumbnail, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Clicking_a_row_shows_its_details_preview_and_settings()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2))
            Click_Row(Form, 1)

            Dim Groups As New List(Of String)
            For Each Item As ListViewItem In Form.ListView1.Items
                Groups.Add(Item.Group.Name)
            Next
            Assert.Contains("General", Groups)
            Assert.Contains("Video", Groups)
            Assert.Contains("Audio", Groups)
            Assert.Equal(Clip("clipB.mp4"), Form.ListView1.Items(0).SubItems(1).Text)
            Assert.EndsWith("clipB_" & Clip("clipB.mp4").GetHashCode().ToString("X8") & ".PNG", Form.PictureBox1.ImageLocation)
            ' Each control takes clipB's own values and is marked "  < Original >" with two
            ' spaces; 640x360 matches the 16:9 preset "nHD (640x360)".
            Assert.Equal(30D, Form.NumericUpDown2.Value)
            Assert.Equal("30  < Original >", Form.ComboBox7.Text)
            Assert.Equal("nHD (640x360)  < Original >", Form.ComboBox6.Text)
            Assert.Equal("16:9  < Original >", Form.ComboBox3.Text)
            Assert.Equal(128D, Form.NumericUpDown4.Value)
        End Using
    End Sub

    <Fact>
    Public Sub A_mouse_click_shows_the_clicked_row_not_the_one_selected_before()
        Using Form As Form1 = Start_Form()
            Add_Videos(Form, Clip("clipA.mp4"), Clip("clipB.mp4", "640x360", 30, Channels:=2))
            ' The grid's own mouse handling, in the order a click under Mono calls it.
            For Each Index As Integer In {0, 1}
                ' Pressing 5 pixels inside the cell's corner keeps the point in column 1 of that
                ' row.
                Dim Cell As Drawing.Rectangle = Form.DataGridView1.GetCellDisplayRectangle(1, Index, False)
                Dim Press As New MouseEventArgs(MouseButtons.Left, 1, Cell.X + 5, Cell.Y + 5, 0)
                Run(Form.DataGridView1, "OnMouseDown", Press)
                Run(Form.DataGridView1, "OnClick", Press)
                Run(Form.DataGridView1, "OnMouseClick", Press)
                Run(Form.DataGridView1, "OnMouseUp", Press)
            Next
            ' Row 0 and then row 1 are clicked, so both labels must show clipB and not the row
            ' selected before.
            Assert.EndsWith(Clip("clipB.mp4"), Form.ToolStripStatusLabel2.Text)
            Assert.Equal("nHD (640x360)  < Original >", Form.ComboBox6.Text)
        End Using
    End Sub

End Class
