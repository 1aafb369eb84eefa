''' <summary>
''' Globals shared by the parts of Form1: the language tables, the external programs, the folders
''' and the preset lists of the output settings.
''' </summary>
Module Module1

    ''' <summary>
    ''' Keys of the [Message] section of the language file, filled by Language_Set.
    ''' </summary>
    Public Message() As String

    ''' <summary>
    ''' Texts of the [Message] section, at the same index as their keys in Message.
    ''' </summary>
    Public Msg_String() As String

    ''' <summary>
    ''' Number of entries read into Message and Msg_String.
    ''' </summary>
    Public Message_Count As Integer

    ''' <summary>
    ''' MediaInfo's command-line program, found on PATH.
    ''' </summary>
    Public MediaInfo As String = "mediainfo"

    ''' <summary>
    ''' ffmpeg, found on PATH.
    ''' </summary>
    Public ffmpeg As String = "ffmpeg"

    Public Quote As String = Chr(34)

    ''' <summary>
    ''' The per-user folder of TorsaLia, ending in the directory separator. Form1.Load creates it.
    ''' </summary>
    Public Application_Data_Path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TorsaLia") & IO.Path.DirectorySeparatorChar

    ''' <summary>
    ''' File name of the conversion log in Application_Data_Path.
    ''' </summary>
    Public ConversionLog As String = "ConversionLog.txt"

    ''' <summary>
    ''' Folder of the thumbnails.
    ''' </summary>
    Public TempFolder As String = Application_Data_Path & "Temp"

    Public VersionText As String = ""

    Public Output_Aspect_ratio() As String = {"16:9", "16:10", "4:3", "3:2", "5:4", "11:9", "15:9", "25:16", "256:135"}

    ' Each entry is "Label (WxH)": the text in parentheses becomes ffmpeg's -s WxH.
    Public Output_Resolution_16_9() As String = {"nHD (640x360)", "qHD (960x540)", "HD (1280x720)", "HD+ (1600x900)", "FHD (1920x1080)", "QHD (2560x1440)", "4K UHD (3840x2160)", "8K UHD (7680x4320)"}
    Public Output_Resolution_16_10() As String = {"WXGA (1280x800)", "WXGA+ (1440x900)", "WSXGA+ (1680x1050)", "WUXGA (1920x1200)", "WQXGA (2560x1600)", "WQUXGA (3840x2400)"}
    Public Output_Resolution_4_3() As String = {"QVGA (320x240)", "VGA (640x480)", "SVGA (800x600)", "XGA (1024x768)", "SXGA- (1280x960)", "UXGA (1600x1200)", "QXGA (2048x1536)"}
    Public Output_Resolution_3_2() As String = {"HVGA (480x320)", "DVGA (960x640)", "WXGA (1152x768)", "FWXGA+ (1440x960)", "3:2 (2160x1440)"}
    Public Output_Resolution_5_4() As String = {"SXGA (1280x1024)", "QSXGA (2560x2048)"}
    Public Output_Resolution_11_9() As String = {"QCIF (176x144)", "CIF (352x288)", "4CIF (704x576)"}
    Public Output_Resolution_15_9() As String = {"WVGA (800x480)", "WXGA (1280x768)"}
    Public Output_Resolution_25_16() As String = {"WSXGA (1600x1024)"}
    Public Output_Resolution_256_135() As String = {"DCI 2K (2048x1080)", "DCI 4K (4096x2160)"}

    Public Output_Frame_rate() As String = {"15", "24", "25", "30", "50", "60", "120"}

    ''' <summary>
    ''' Video bit rates in kb/s.
    ''' </summary>
    Public Output_Video_bitrate() As String = {"500", "1000", "2000", "3000", "5000", "8000", "12000", "20000", "40000"}

    ''' <summary>
    ''' Audio bit rates in kb/s. "0" gives no -b:a flag.
    ''' </summary>
    Public Output_Audio_bitrate() As String = {"0", "64", "96", "128", "160", "192", "256", "320"}

    ''' <summary>
    ''' Sampling rates in Hz. "0" gives no -ar flag.
    ''' </summary>
    Public Output_Sampling_rate() As String = {"0", "22050", "32000", "44100", "48000", "96000"}

    Public Output_Channel() As String = {"1 channel", "2 channels"}

    ''' <summary>
    ''' For each codec name of ComboBox4, the largest width times height it encodes.
    ''' </summary>
    Public Max_resolution(,) As String = {
        {"AV1 (AOMedia Video 1)", "35389440"},
        {"Sorenson Spark", "8847360"},
        {"H.264 (MPEG-4 AVC)", "35389440"},
        {"H.265 (MPEG-H HEVC)", "35389440"},
        {"H.266 VVC (Versatile Video Coding)", "132710400"},
        {"Xvid", "8847360"},
        {"Divx", "8847360"},
        {"MPEG-1", "16769025"},
        {"MPEG-2", "2211840"},
        {"MPEG-4", "8847360"},
        {"WMV", "2073600"},
        {"VP8", "268402689"},
        {"VP9", "268435456"},
        {"Theora", "268435456"},
        {"FFV1", "268435456"}}

    <Flags>
    Public Enum EXECUTION_STATE As UInteger
        ES_SYSTEM_REQUIRED = &H1
        ES_DISPLAY_REQUIRED = &H2
        ES_CONTINUOUS = &H80000000UI
    End Enum

    ''' <summary>
    ''' Keeps the system awake while a conversion runs. Under Mono, "kernel32" loads the stand-in
    ''' libkernel32.so beside the program.
    ''' </summary>
    <Runtime.InteropServices.DllImport("kernel32")>
    Public Function SetThreadExecutionState(esFlags As EXECUTION_STATE) As EXECUTION_STATE
    End Function

End Module
