<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts Form1 as the program does, reaches its private members, and makes the test clips with
''' ffmpeg.
''' </summary>
Module Host

    Public Function Start_Form() As Form1
        ' Language_Set reads Language\English.ini from the working directory.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Application_Data_Path = Temp_Folder("appdata") & Path.DirectorySeparatorChar
        Dim Form As New Form1()
        Form.Show()
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Application.DoEvents()
        Return Form
    End Function

    Public Function Run(Form As Object, Name As String, ParamArray Args() As Object) As Object
        Return Form.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, Args)
    End Function

    Public Function Field(Form As Object, Name As String) As Object
        Return Form.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Public Sub Set_Field(Form As Object, Name As String, Value As Object)
        Form.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, Value)
    End Sub

    Public Sub Pump_Until(Done As Func(Of Boolean), Optional Seconds As Integer = 120)
        Dim Limit As Date = Now.AddSeconds(Seconds)
        While Not Done()
            If Now > Limit Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Adds the files as the "Add videos" command does and waits for the thumbnails.
    ''' </summary>
    Public Sub Add_Videos(Form As Form1, ParamArray Paths() As String)
        Dim Thumbnails_Done As Boolean = False
        Dim Done_Handler As ComponentModel.RunWorkerCompletedEventHandler = Sub() Thumbnails_Done = True
        Dim Worker As ComponentModel.BackgroundWorker = Form.BackgroundWorker2
        AddHandler Worker.RunWorkerCompleted, Done_Handler
        Run(Form, "Add_videos", New Object() {Paths})
        If Form.DataGridView1.Rows.Count > 0 Then Pump_Until(Function() Thumbnails_Done)
        RemoveHandler Worker.RunWorkerCompleted, Done_Handler
    End Sub

    ''' <summary>
    ''' Selects one row and runs what a click on it runs.
    ''' </summary>
    Public Sub Click_Row(Form As Form1, Index As Integer)
        Form.DataGridView1.ClearSelection()
        Form.DataGridView1.Rows(Index).Selected = True
        Run(Form, "DataGridView1_CellMouseClick", Form.DataGridView1, New DataGridViewCellMouseEventArgs(1, Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
    End Sub

    Public Function Temp_Folder(Name As String) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "TorsaLia.Tests", Name & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    Private ReadOnly Clip_Folder As String = Temp_Folder("clips")

    ''' <summary>
    ''' A clip made once per run with ffmpeg's test sources: a test picture and a tone.
    ''' </summary>
    Public Function Clip(Name As String, Optional Size As String = "320x240", Optional Rate As Integer = 25, Optional Seconds As Integer = 2, Optional Channels As Integer = 1) As String
        Dim File_Path As String = Path.Combine(Clip_Folder, Name)
        If Not File.Exists(File_Path) Then
            Dim Video As String = If(Size = "", "", String.Format("-f lavfi -i testsrc=size={0}:rate={1} ", Size, Rate))
            Tool("ffmpeg", String.Format("-v error {0}-f lavfi -i sine=frequency=440 -t {1} -ac {2} -pix_fmt yuv420p -preset ultrafast ""{3}""", Video, Seconds, Channels, File_Path))
        End If
        Return File_Path
    End Function

    ''' <summary>
    ''' Runs a program to its end and returns what it printed.
    ''' </summary>
    Public Function Tool(Program As String, Arguments As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(Program, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim Output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Output
        End Using
    End Function

    ''' <summary>
    ''' What mediainfo prints of a file through an --Output template such as "Video;%Width%".
    ''' </summary>
    Public Function Media_Info(File_Path As String, Template As String) As String
        Return Tool("mediainfo", "--Output=""" & Template & """ """ & File_Path & """").Trim()
    End Function

    ''' <summary>
    ''' Closes every dialog that opens over Form1 while it lives, as a user pressing OK would, and
    ''' lets the minute of a shut-down countdown pass at once.
    ''' </summary>
    Public Class Dialog_Closer
        Implements IDisposable
        Private WithEvents Tick_Timer As New Timer With {.Interval = 100}
        Public Closed As New List(Of String)

        Public Sub New()
            Tick_Timer.Start()
        End Sub

        Private Sub Tick_Timer_Tick(sender As Object, e As EventArgs) Handles Tick_Timer.Tick
            For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
                If TypeOf Open Is Form6 Then
                    While Open.Visible
                        Run(Open, "Timer1_Tick", Open, EventArgs.Empty)
                    End While
                ElseIf Not TypeOf Open Is Form1 Then
                    Closed.Add(Open.Text)
                    Open.Close()
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Tick_Timer.Dispose()
        End Sub
    End Class

End Module
