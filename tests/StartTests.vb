''' <summary>
''' Checks Form1 as Start_Form leaves it: English texts, which buttons and tabs start enabled, and
''' the created data folder. It then checks a custom language file and the GcdRec helper.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_applies_the_English_file_and_shows_the_empty_list()
        Using Form As Form1 = Start_Form()
            Assert.Equal("TorsaLia", Form.Text)
            Assert.Equal("Add videos", Form.ToolStripButton1.Text)
            Assert.Equal("Video", Form.TabPage1.Text)
            Assert.True(Form.ToolStripButton1.Enabled)
            Assert.False(Form.ToolStripButton5.Enabled)
            Assert.False(Form.ToolStripButton9.Enabled)
            Assert.False(Form.ToolStripButton10.Enabled)
            Assert.False(Form.TabPage1.Enabled)
            Assert.True(Directory.Exists(Application_Data_Path))
        End Using
    End Sub

    <Fact>
    Public Sub Language_Set_applies_a_designer_text_and_a_message_from_the_file()
        Using Form As Form1 = Start_Form()
            Dim Folder As String = Temp_Folder("language")
            Directory.CreateDirectory(Path.Combine(Folder, "Language"))
            File.WriteAllLines(Path.Combine(Folder, "Language", "Test.ini"), {
                "[Form1.Designer]", "CheckBox1.Text=Entrelacement", "ToolStripButton5.ToolTipText=Convertir", "Column2.HeaderText=Général",
                "[Message]", "Msg44=< Source >"})
            ' Moving the working directory makes "Test" resolve to the file just written;
            ' Start_Form sets it back for the next test.
            Directory.SetCurrentDirectory(Folder)
            Run(Form, "Language_Set", "Test")

            Assert.Equal("Entrelacement", Form.CheckBox1.Text)
            Assert.Equal("Convertir", Form.ToolStripButton5.ToolTipText)
            Assert.Equal("Général", Form.DataGridView1.Columns(1).HeaderText)
            ' Msg_String is indexed by the key's position in Message.
            Assert.Equal("< Source >", Msg_String(Array.IndexOf(Message, "Msg44")))
        End Using
    End Sub

    <Fact>
    Public Sub GcdRec_gives_the_greatest_common_divisor()
        ' 1920 and 1080 share 120; a zero argument gives the other number, and 0, 0 gives 0.
        Assert.Equal(120, Form1.GcdRec(1920, 1080))
        Assert.Equal(7, Form1.GcdRec(7, 0))
        Assert.Equal(0, Form1.GcdRec(0, 0))
    End Sub

End Class
