' Switches which tabs, toolbar buttons and menu items can be used in two screen states, and
' localizes the form's captions from a per-language INI file. Language_Set reads the file once.
' Entries in the "[Form1.Designer]" section are applied at once to child controls found by name.
' The rest are buffered and matched afterwards against the form itself, menu strip, tool strip,
' grid columns, context menu and list view parts, which are not child controls. Entries in the
' "[Message]" section are appended to the shared Message/Msg_String arrays and Message_Count. Both
' Control_switch routines also read VersionText and Output_settings_copy_num, so those must be set
' before they are called.
Imports System.Globalization
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A value of -1 means no copy is available: Control_switch3 enables ToolStripButton10,
    ''' ToolStripMenuItem12 and ToolStripMenuItem14 only when this is not -1.
    ''' </summary>
    Private Output_settings_copy_num As Integer
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem23 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As ToolStripMenuItem
    Friend WithEvents ToolStripButton9 As ToolStripButton
    Friend WithEvents ToolStripButton10 As ToolStripButton
    Friend WithEvents ToolStripMenuItem13 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As ToolStripMenuItem

    ''' <summary>
    ''' Locks all three tab pages and disables toolbar buttons 3 to 6 and context items 26 to 29.
    ''' ToolStripMenuItem21 and the three copy-related items are only ever switched on here, never
    ''' off, so they keep whatever state an earlier call left them in.
    ''' </summary>
    Private Sub Control_switch3()
        TabPage1.Enabled = False
        TabPage2.Enabled = False
        TabPage3.Enabled = False
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = False
        ToolStripButton4.Enabled = False
        ToolStripButton5.Enabled = False
        ToolStripButton6.Enabled = False
        ToolStripButton7.Enabled = True
        ToolStripButton9.Enabled = True
        ToolStripMenuItem2.Enabled = True
        ToolStripMenuItem3.Enabled = True
        ToolStripMenuItem5.Enabled = True
        ToolStripMenuItem8.Enabled = True
        ToolStripMenuItem9.Enabled = False
        ToolStripMenuItem10.Enabled = False
        ToolStripMenuItem11.Enabled = True
        ToolStripMenuItem13.Enabled = True
        ToolStripMenuItem18.Enabled = True
        ToolStripMenuItem20.Enabled = True
        If VersionText <> "" Then
            ToolStripMenuItem21.Enabled = True
        End If
        ToolStripMenuItem23.Enabled = True
        ToolStripMenuItem24.Enabled = True
        ToolStripMenuItem25.Enabled = True
        ToolStripMenuItem26.Enabled = False
        ToolStripMenuItem27.Enabled = False
        ToolStripMenuItem28.Enabled = False
        ToolStripMenuItem29.Enabled = False
        If Output_settings_copy_num <> -1 Then
            ToolStripButton10.Enabled = True
            ToolStripMenuItem12.Enabled = True
            ToolStripMenuItem14.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Uses the same tab and button lock as Control_switch3, but unconditionally disables buttons 9
    ''' and 10 and menu items 5, 8, 11 to 14, and enables item 10. ToolStripMenuItem21 is only
    ''' turned off when VersionText is empty; otherwise its earlier state stays.
    ''' </summary>
    Private Sub Control_switch4()
        TabPage1.Enabled = False
        TabPage2.Enabled = False
        TabPage3.Enabled = False
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = False
        ToolStripButton4.Enabled = False
        ToolStripButton5.Enabled = False
        ToolStripButton6.Enabled = False
        ToolStripButton7.Enabled = True
        ToolStripButton9.Enabled = False
        ToolStripButton10.Enabled = False
        ToolStripMenuItem2.Enabled = True
        ToolStripMenuItem3.Enabled = True
        ToolStripMenuItem5.Enabled = False
        ToolStripMenuItem8.Enabled = False
        ToolStripMenuItem9.Enabled = False
        ToolStripMenuItem10.Enabled = True
        ToolStripMenuItem11.Enabled = False
        ToolStripMenuItem12.Enabled = False
        ToolStripMenuItem13.Enabled = False
        ToolStripMenuItem14.Enabled = False
        ToolStripMenuItem18.Enabled = True
        ToolStripMenuItem20.Enabled = True
        If VersionText = "" Then
            ToolStripMenuItem21.Enabled = False
        End If
        ToolStripMenuItem23.Enabled = True
        ToolStripMenuItem24.Enabled = True
        ToolStripMenuItem25.Enabled = True
        ToolStripMenuItem26.Enabled = False
        ToolStripMenuItem27.Enabled = False
        ToolStripMenuItem28.Enabled = False
        ToolStripMenuItem29.Enabled = False
    End Sub
    ''' <summary>
    ''' Language is the file's base name, so "en" resolves to &lt;current
    ''' directory&gt;/Language/en.ini. The lookup uses the process working directory, not the
    ''' executable's folder.
    ''' </summary>
    Private Sub Language_Set(Language As String)
        Try
            Dim Ini_file_path As String = Directory.GetCurrentDirectory & Path.DirectorySeparatorChar & "Language" & Path.DirectorySeparatorChar & Language & ".ini"
            ' Application.Exit does not stop this method, so the Exit Sub is needed to skip
            ' parsing a file that does not exist.
            If Not File.Exists(Ini_file_path) Then
                MessageBox.Show("Language file not found" & vbCrLf & vbCrLf & "Please reinstall the program.", "Critical error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                Exit Sub
            End If
            Dim ret As Integer = 0
            Dim cnt As Integer = 0
            Dim MC_String As String = ""
            Dim Index As Integer
            Dim Control_Name_Array() As String = Nothing
            Dim Property_Name_Array() As String = Nothing
            Dim Text_Name_Array() As String = Nothing
            ' Index is still 0 here, so each array starts with one empty slot. The arrays are
            ' resized before every write, so their length stays Index + 1. After the first
            ' buffered entry, for example, the length is 2, slot 0 is filled and slot 1 is
            ' Nothing.
            ReDim Control_Name_Array(Index)
            ReDim Property_Name_Array(Index)
            ReDim Text_Name_Array(Index)
            ' ReDim throws away any earlier contents. New entries are written starting at the
            ' current Message_Count, and the same one-trailing-slot pattern follows.
            ReDim Message(Message_Count)
            ReDim Msg_String(Message_Count)
            Using sr As New StreamReader(Ini_file_path, System.Text.Encoding.GetEncoding("UTF-8"))
                While sr.Peek() > -1
                    Dim line As String = sr.ReadLine
                    ' Blank lines and lines of two characters or fewer are skipped, so a bare "[]"
                    ' never becomes a section header.
                    If line.Length > 2 Then
                        ' A bracketed line only changes the current section. Key lines in any
                        ' section other than the two handled below are ignored.
                        If line.Substring(0, 1).Equals("[") And line.Substring(line.Length - 1, 1).Equals("]") Then
                            MC_String = line
                        ElseIf MC_String = "[Form1.Designer]" And line.IndexOf("="c) <> -1 Then
                            ' A key needs a dot. "ToolStripButton1.ToolTipText = Open" splits into
                            ' the name "ToolStripButton1", the property "ToolTipText" and the
                            ' value "Open". Because Split breaks on every "=", a value is cut off
                            ' at its first "=".
                            If line.IndexOf("="c) > -1 And line.IndexOf("."c) > -1 Then
                                Dim SS() As String = line.Split("=")
                                Dim SS2() As String = SS(0).Split(".")
                                ' The search covers nested children, and the name is looked up
                                ' untrimmed. When a control is found, its Text is set whatever
                                ' property the key names; the property part only matters for
                                ' buffered entries.
                                Dim ctls() As Control = Me.Controls.Find(SS2(0), True)
                                If ctls.Length > 0 Then
                                    ctls(0).Text = SS(1).Trim
                                Else
                                    Array.Resize(Control_Name_Array, Control_Name_Array.Length + 1)
                                    Array.Resize(Property_Name_Array, Property_Name_Array.Length + 1)
                                    Array.Resize(Text_Name_Array, Text_Name_Array.Length + 1)
                                    Control_Name_Array(Index) = SS2(0).Trim
                                    Property_Name_Array(Index) = SS2(1).Trim
                                    Text_Name_Array(Index) = SS(1).Trim
                                    Index += 1
                                End If
                            End If
                        ElseIf MC_String = "[Message]" And line.IndexOf("="c) <> -1 Then
                            ' Key and value are trimmed and appended in file order.
                            Dim SS() As String = line.Split("=")
                            Array.Resize(Message, Message.Length + 1)
                            Array.Resize(Msg_String, Msg_String.Length + 1)
                            Message(Message_Count) = SS(0).Trim
                            Msg_String(Message_Count) = SS(1).Trim
                            Message_Count += 1
                        End If
                    End If
                End While
            End Using
            ' Controls.Find only searches children, so an entry keyed by the form's own Name
            ' always ends up buffered and becomes the window title here.
            ret = Array.IndexOf(Control_Name_Array, Name)
            If ret <> -1 Then
                Me.Text = Text_Name_Array(ret)
            End If
            ' Drop-down items are translated only one level deep, and only under a top-level item
            ' that has its own "Text" entry.
            For Each mm As ToolStripMenuItem In MenuStrip1.Items
                ret = Array.IndexOf(Control_Name_Array, mm.Name)
                If ret <> -1 Then
                    If Property_Name_Array(ret) = "Text" Then
                        mm.Text = Text_Name_Array(ret)
                        For i As Integer = 0 To mm.DropDownItems.Count - 1
                            ret = Array.IndexOf(Control_Name_Array, mm.DropDownItems(i).Name)
                            If ret <> -1 Then
                                If Property_Name_Array(ret) = "Text" Then
                                    mm.DropDownItems(i).Text = Text_Name_Array(ret)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' Tool strip items are the only ones here that accept either "Text" or "ToolTipText".
            For Each tt As ToolStripItem In ToolStrip1.Items
                ret = Array.IndexOf(Control_Name_Array, tt.Name)
                If ret <> -1 Then
                    If Property_Name_Array(ret) = "Text" Then
                        tt.Text = Text_Name_Array(ret)
                    ElseIf Property_Name_Array(ret) = "ToolTipText" Then
                        tt.ToolTipText = Text_Name_Array(ret)
                    End If
                End If
            Next
            ' Grid columns are matched by column Name and only take a "HeaderText" entry.
            For i As Integer = 0 To DataGridView1.Columns.Count - 1
                ret = Array.IndexOf(Control_Name_Array, DataGridView1.Columns(i).Name)
                If ret <> -1 Then
                    If Property_Name_Array(ret) = "HeaderText" Then
                        DataGridView1.Columns(i).HeaderText = Text_Name_Array(ret)
                    End If
                End If
            Next
            For i As Integer = 0 To ContextMenuStrip1.Items.Count - 1
                ret = Array.IndexOf(Control_Name_Array, ContextMenuStrip1.Items(i).Name)
                If ret <> -1 Then
                    If Property_Name_Array(ret) = "Text" Then
                        ContextMenuStrip1.Items(i).Text = Text_Name_Array(ret)
                    End If
                End If
            Next
            ' List view columns and groups are keyed by position, not by name. The first column
            ' uses "ColumnHeader1.Text" and the first group uses "ListViewGroup1.Text".
            For i As Integer = 0 To ListView1.Columns.Count - 1
                ret = Array.IndexOf(Control_Name_Array, "ColumnHeader" & (i + 1).ToString)
                If ret <> -1 Then
                    If Property_Name_Array(ret) = "Text" Then
                        ListView1.Columns(i).Text = Text_Name_Array(ret)
                    End If
                End If
            Next
            For i As Integer = 0 To ListView1.Groups.Count - 1
                ret = Array.IndexOf(Control_Name_Array, "ListViewGroup" & (i + 1).ToString)
                If ret <> -1 Then
                    If Property_Name_Array(ret) = "Text" Then
                        ListView1.Groups(i).Header = Text_Name_Array(ret)
                    End If
                End If
            Next
        Catch ex As FileNotFoundException
            ' Every handler does the same thing: it shows the exception message, with a Japanese
            ' caption when the current culture is ja-JP and "Error" otherwise. The remaining
            ' buffered entries are then not applied.
            If CultureInfo.CurrentCulture.Name = "ja-JP" Then
                MessageBox.Show(ex.Message, "エラー")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        Catch ex As IOException
            If CultureInfo.CurrentCulture.Name = "ja-JP" Then
                MessageBox.Show(ex.Message, "エラー")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        Catch ex As UnauthorizedAccessException
            If CultureInfo.CurrentCulture.Name = "ja-JP" Then
                MessageBox.Show(ex.Message, "エラー")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        Catch ex As ArgumentException
            If CultureInfo.CurrentCulture.Name = "ja-JP" Then
                MessageBox.Show(ex.Message, "エラー")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        Catch ex As OutOfMemoryException
            If CultureInfo.CurrentCulture.Name = "ja-JP" Then
                MessageBox.Show(ex.Message, "エラー")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        Catch ex As Exception
            If CultureInfo.CurrentCulture.Name = "ja-JP" Then
                MessageBox.Show(ex.Message, "エラー")
            Else
                MessageBox.Show(ex.Message, "Error")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Prevent system sleep
    ''' </summary>
    Public Sub PreventSleep()
        ' Set the desired execution state to prevent the system from sleeping
        SetThreadExecutionState(EXECUTION_STATE.ES_SYSTEM_REQUIRED Or EXECUTION_STATE.ES_CONTINUOUS)
    End Sub
    ''' <summary>
    ''' Enable system Sleep
    ''' </summary>
    Public Sub Reset()
        ' Reset the execution state to the default state
        SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS)
    End Sub
    ''' <summary>
    ''' Recursive Euclid: GcdRec(12, 18) → (18, 12) → (12, 6) → (6, 0) returns 6, and GcdRec(0, 0)
    ''' returns 0. Mod keeps the dividend's sign, so negative inputs can give a negative result:
    ''' GcdRec(4, -6) → (-6, 4) → (4, -2) → (-2, 0) returns -2.
    ''' </summary>
    Public Shared Function GcdRec(ByVal a As Integer, ByVal b As Integer) As Integer
        Return If(b = 0, a, GcdRec(b, a Mod b))
    End Function
End Class
