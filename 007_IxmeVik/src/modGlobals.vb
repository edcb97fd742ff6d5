' Keeps the program's shared state in module fields: palette, fonts, settings objects, displays,
' the button page and frame-extractor flags. It also holds the helpers that save, load, repair and
' look that state up. Settings are stored as indented XML, with the program settings and
' remote-server list under the user's local application data. The RTD, SDI, output and brightness
' files sit in folders below glob_ProgramSettings.ClipDirectory, so ReadGlobProgramSettings has to
' run first for their paths to use the saved folder. glob_ButtonAvailable relocates a button's
' missing media under MediaDir, stores the record in glob_ButtonPage.MediaButtons and refreshes
' the same-numbered ucMediaBtn on frmUI's panels.
Imports System.IO
Imports System.Xml.Serialization
Public Module modGlobals


    ''' <summary>
    ''' Channel palette indexed by position: entries 0 to 4 are the five channel colours and entry
    ''' 5, black, is the audio colour. Fields below copy entries out of this array while the module
    ''' initialises, and module fields initialise in the order they are written, so this array must
    ''' stay above them.
    ''' </summary>
    Public _ChannelColors As Color() = New Color() {Color.FromArgb(255, 220, 55, 69),
                                                     Color.FromArgb(255, 20, 127, 73),
                                                     Color.FromArgb(255, 70, 96, 173),
                                                     Color.FromArgb(255, 230, 132, 21),
                                                     Color.FromArgb(255, 123, 45, 215),
                                                     Color.FromArgb(255, 0, 0, 0)}               '5 channel + 1 audio color
    ''' <summary>
    ''' Color is a structure, so this field keeps a copy of entry 5 as it was at start-up. Assigning
    ''' a new colour to _ChannelColors(5) later does not change it. The same holds for _ObraVia_Blue
    ''' and _ObraVia_Orange, which copy entries 2 and 3.
    ''' </summary>
    Public ReadOnly _ChannelColor_Audio As Color = _ChannelColors(5)
    '*********************  Named colours of the dark grids, taken from the program's palette (the designers'
    '*********************  form background and the channel colours)
    Public ReadOnly _ObraVia_Black As Color = Color.FromArgb(255, 64, 64, 64)
    Public ReadOnly _ObraVia_DarkGrey As Color = Color.FromArgb(255, 100, 100, 100)
    Public ReadOnly _ObraVia_LightGrey As Color = Color.FromArgb(255, 222, 222, 222)
    Public ReadOnly _ObraVia_White As Color = Color.White
    ''' <summary>
    ''' Blue and orange are the channel colours at indexes 2 and 3. glob_SetupDatagridStyle uses
    ''' them as the selection back and fore colours of grid cells, while black, white and light grey
    ''' are the normal grid colours.
    ''' </summary>
    Public ReadOnly _ObraVia_Blue As Color = _ChannelColors(2)
    Public ReadOnly _ObraVia_Orange As Color = _ChannelColors(3)
    ''' <summary>
    ''' The one button page in memory. glob_ButtonAvailable grows its MediaButtons array and stores
    ''' each record at the index given by its ButtonItemNumber. glob_HotKey_ClearConfict scans the
    ''' same array and requires it not to be Nothing.
    ''' </summary>
    Public glob_ButtonPage As New clsButtonPage
    ''' <summary>
    ''' glob_ButtonAvailable and glob_FindThumbnailPath build paths by appending folder and file
    ''' names straight onto this value. glob_ButtonAvailable adds a missing trailing backslash to it
    ''' in place, while glob_FindThumbnailPath assumes the backslash is already there.
    ''' </summary>
    Public MediaDir As String = "D:\LaunchpadContent"                                   '<-- Should be set from the program settings file
    ''' <summary>
    ''' ReadGlobProgramSettings replaces this object as a whole when the file deserialises, so code
    ''' holding a reference to the old object keeps reading the old values. Its ClipDirectory is the
    ''' base folder of the RTD and DisplayLayouts files. Its Clip_Behaviour record is the default
    ''' set that glob_MediaButton_ApplyDefaultProperties and the command-type buttons take their
    ''' behaviour from.
    ''' </summary>
    Public glob_ProgramSettings As New clsProgramSettings
    ''' <summary>
    ''' Each of these settings objects starts as a fresh default instance and is swapped for the
    ''' deserialised one by its reader. Those readers are ReadGlobRTDSettings, ReadGlobSDISettings,
    ''' Read_OutputSettings and glob_ReadBrightnessColorSettings. A read that throws leaves the
    ''' current instance in place.
    ''' </summary>
    Public glob_RTDSettings As New clsRTDSettings
    Public glob_BlackmagicSetings As New clsBlackmagicSettings
    Public glob_BrightnessColorsettings As New clsBrightnessColorSettings
    Public glob_OutputSettings As New clsOutputs
    ''' <summary>
    ''' One persistent client per remote server of the settings; master playlist syncs are queued to
    ''' each.
    ''' </summary>
    Public glob_lstRemoteServerTCPClients As New List(Of clsPersistantTCPClient)
    Public glob_lstLocalIPAddresses As New List(Of String)
    ''' <summary>
    ''' Two shared grid styles that hold empty defaults until glob_SetupDatagridStyle fills them.
    ''' The column style wraps text and the cell style does not.
    ''' </summary>
    Public glob_DataGridViewColumnStyle As New DataGridViewCellStyle
    Public glob_DataGridViewCellStyle As New DataGridViewCellStyle
    Public myWebVBL As New clsWebVBLs.classVBL
    ''' <summary>
    ''' Shared log used by every helper here. The second argument of AddMSG is True on most failure
    ''' messages and False for progress notes, such as the frame-rate report or a missing
    ''' remote-server file.
    ''' </summary>
    Public LOG As New clsLog
    ''' <summary>
    ''' Every lookup in this module that reads Displays first checks it for Nothing and then returns
    ''' its not-found value instead of failing. glob_ButtonAvailable stops before touching the
    ''' screen when Displays is Nothing and a numeric destination needs mapping.
    ''' </summary>
    Public Displays As clsDisplaySurface()                                              '<--This is the current display surface - used throughout the program
    '*********************  These are used by diaConfigLayers
    Public fLastSelectedFont As System.Drawing.Font
    Public glbSplashScreenUnloaded As Boolean
    Public globCaptureCardCapabilities() As clsDecklinkCapabilities
    Public _MaxAllowedSignIndex As Integer = 4
    Public globPlaylistTimerInterval As Integer = 500                                        '<--  Sets the default time frame in ms for polling for the last frame to retirun to start
    ''' <summary>
    ''' The values are explicit Short numbers from -1 (Dimentioned) to 6 (ClipError), so reordering
    ''' the members does not change what a stored or compared number means.
    ''' </summary>
    Public Enum _PlayerState As Short
        Dimentioned = -1
        Uninitialized = 0        'MVP Clip is dimentioned but has not yet been initialized
        Initializing = 1
        Ready = 2
        Stopped = 3
        Paused = 4
        Running = 5
        ClipError = 6

    End Enum
    ''' <summary>
    ''' The kind of output a play control drives.
    ''' </summary>
    Public Enum _ControlTypes As Short
        VideoOutput = 0
        AudioOutput = 1
    End Enum
    ''' <summary>
    ''' The template layers of a play control, by their _3DLayers number.
    ''' </summary>
    Public Enum enumButtonLayer As Short
        ''' <summary>
        ''' BG and FG take the numbers of the bug layers in _3DLayers, which are themselves the
        ''' video control's E3DLayers values. A button layer can therefore be cast straight to a
        ''' layer number the control accepts.
        ''' </summary>
        BG = _3DLayers.BG_Bug
        FG = _3DLayers.FG_Bug
    End Enum
    ''' <summary>
    ''' The resize choices of the external-control protocol ("S", "Z", "C"), by the values the
    ''' server gives them in _ResizeOptions.
    ''' </summary>
    Public Enum ResizeToSurface As Integer
        ''' <summary>
        ''' Each member takes its number from _ResizeOptions: Stretch is 0, Zoom is 7 and Crop is 6.
        ''' A value of this enum therefore converts to _ResizeOptions by a plain cast, with no
        ''' lookup table.
        ''' </summary>
        Stretch_To_Surface = _ResizeOptions._Stretch
        Zoom_To_Surface = _ResizeOptions._AutoZoom
        Crop_To_Surface = _ResizeOptions._ZoomAndCrop
    End Enum
    ''' <summary>
    ''' AUTO is an SDI output without a fixed mode, the value of clsOutputs.SDIOutput.SDI_Modes.None.
    ''' </summary>
    Public Enum eResolution_Idx As Integer
        AUTO = clsOutputs.SDIOutput.SDI_Modes.None
    End Enum
    Public glob_MaxNumberTabs As Integer = 9
    ''' <summary>
    ''' Rows and columns are declared without As, so with Option Strict off they are Object fields
    ''' holding boxed integers. Arithmetic on them goes through late binding.
    ''' </summary>
    Public glob_NumberOfButtonPage_Rows = 9
    Public glob_NumberOfButtonPage_Columns = 9
    Public tmpLOCntnr As cls3DLayoutContainer
    Public _LicensePath As String = ""
    Public _ProductVersionPath As String = ""
    ''' <summary>
    ''' An empty string means not chosen yet. SaveGlobRemoteServerSettings and
    ''' ReadGlobRemoteServerSettings fill this path on first use and reuse it afterwards, so setting
    ''' it beforehand redirects both of them.
    ''' </summary>
    Public glob_RemoteServerCollectionPath As String = ""
    Public glob_RemoteServersCollection As New clsRemoteServerCollection
    '*********************   Transitions
    Public glob_Transitions As New List(Of String) 'Contains a list of all availible Transitions as strings in the format canvasSlideTransBottom
    Public glob_EaseinCurves As New List(Of String)
    Public glob_Debug As Boolean
    ''' <summary>
    ''' These fonts are sized with GraphicsUnit.Pixel, so their drawn size does not follow the
    ''' screen's DPI setting, unlike the point-sized font of the grid styles. Each is created once
    ''' and shared by reference wherever it is used.
    ''' </summary>
    Public glob_Font_8_Bold As New System.Drawing.Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Pixel)
    Public glob_Font_8 As New System.Drawing.Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel)
    Public glob_Font_10_Bold As New System.Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Pixel)
    Public glob_Font_10 As New System.Drawing.Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Pixel)
    Public glob_Font_12_Bold As New System.Drawing.Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
    Public glob_Font_12 As New System.Drawing.Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)
    Public glob_Font_16_Bold As New System.Drawing.Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Pixel)
    Public glob_Font_16 As New System.Drawing.Font("Arial", 16, FontStyle.Regular, GraphicsUnit.Pixel)
    Public glob_AdminFeaturesLocked As Boolean = False
    ''' <summary>
    ''' WithEvents lets the Handles clauses below wire the extractor's FrameExtracted,
    ''' FrameExtractionError and FrameExtractionFinished events to this module's handlers for the
    ''' life of the program.
    ''' </summary>
    Public WithEvents glob_mrFrameExtractor As New ObraVia.mrFrameExtractor
    ''' <summary>
    ''' State the extractor handlers leave for other code: the last message text, whether it
    ''' reported an error, a ready flag raised with each new message, and Working, which the finish
    ''' handler clears.
    ''' </summary>
    Public glob_FrmExtractor_Message As String = ""
    Public glob_FrmExtractor_Failed As Boolean = False
    Public glob_FrmExtractor_MessageReady As Boolean = False
    Public glob_FrmExtractor_Working As Boolean = False
    ''' <summary>
    ''' Success report. For example, index 12 gives the message "Extracted Frame #12". Failed is
    ''' reset here so the flag always describes the latest message rather than an earlier error.
    ''' </summary>
    Private Sub glob_mrFrameExtractor_FrameExtracted(sender As Object, index As Integer, position As Double, duration As Double) Handles glob_mrFrameExtractor.FrameExtracted
        glob_FrmExtractor_Message = "Extracted Frame #" & index.ToString
        glob_FrmExtractor_Failed = False
        glob_FrmExtractor_MessageReady = True

    End Sub
    ''' <summary>
    ''' The message is "Error on Frame 3:" followed by errorMessage when it has text, so a Nothing
    ''' or empty message still yields the frame part. Failed and MessageReady are both raised, with
    ''' Failed telling the reader this message is an error.
    ''' </summary>
    Private Sub glob_mrFrameExtractor_FrameExtractionError(sender As Object, index As Integer, errorMessage As String) Handles glob_mrFrameExtractor.FrameExtractionError
        Dim sTmpString As String = ""
        sTmpString = "Error on Frame " & index.ToString & ":"
        If errorMessage IsNot Nothing Then
            If Not String.IsNullOrEmpty(errorMessage) Then
                sTmpString = sTmpString & errorMessage
            End If
        End If
        glob_FrmExtractor_Message = sTmpString
        glob_FrmExtractor_Failed = True
        glob_FrmExtractor_MessageReady = True

    End Sub

    ''' <summary>
    ''' Clears Working only. The message fields keep whatever the last frame or error event left in
    ''' them.
    ''' </summary>
    Private Sub glob_mrFrameExtractor_FrameExtractionFinished(sender As Object) Handles glob_mrFrameExtractor.FrameExtractionFinished
        glob_FrmExtractor_Working = False
    End Sub

    ''' <summary>
    ''' Option set for one clip as plain public fields: layer 0, audio off, zero loops and no auto
    ''' start, close or rewind by default. ResizeOption has no initialiser, so it starts at 0, which
    ''' is _Stretch.
    ''' </summary>
    Class glob_mvPlay2_ClipOption
        Public Layer As Short = 0
        Public AudioEnabled As Boolean = False
        Public NumberOfLoops As Integer = 0
        Public AutoStart As Boolean = False
        Public AutoClose As Boolean = False
        Public AutoRewind As Boolean = False
        Public ResizeOption As _ResizeOptions
    End Class
    ''' <summary>
    ''' Does nothing while frmUI.aborting is set. Otherwise asks frmUI.mvp to set the timer of
    ''' SignIndex to iNumerator/iDenominator and logs the Boolean reply; for example, 25 and 1 log
    ''' "Setting framerate [25 / 1] Returned True". A False reply is only logged.
    ''' </summary>
    Public Sub glob_SetFrameRate(SignIndex As Short, iNumerator As Integer, iDenominator As Integer)
        If frmUI.aborting Then Exit Sub
        Dim bTmp As Boolean = frmUI.mvp.SetTimerFrameRate(SignIndex, iNumerator, iDenominator)
        LOG.AddMSG("Setting framerate [" & iNumerator.ToString & " / " & iDenominator.ToString & "] Returned " & bTmp.ToString, False)
    End Sub
    ''' <summary>
    ''' Writes cls as indented XML to xmlPath, replacing any file already there. The serializer is
    ''' built from the object's run-time type, so a derived instance is written with its own members
    ''' and must be read back as that type. Returns True only when Serialize, Flush and Close all
    ''' complete; a type that cannot be serialised, or a write error, gives False with nothing
    ''' logged.
    ''' </summary>
    Public Function SerializeXmlData(xmlPath As String, cls As Object) As Boolean
        SerializeXmlData = Nothing
        Dim x As XmlSerializer = Nothing
        Dim bAbort As Boolean = False
        Dim bReturnTrue = False
        Try
            x = New XmlSerializer(cls.GetType)
        Catch ex As Exception
            bAbort = True
        End Try
        If Not bAbort Then
            If x IsNot Nothing Then
                Dim settings As New System.Xml.XmlWriterSettings()
                settings.Indent = True
                ' The Using block disposes the writer even when Serialize throws. The empty Catch
                ' inside swallows that exception, so bReturnTrue stays False.
                Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(xmlPath, settings)
                    Try
                        x.Serialize(writer, cls)
                        writer.Flush()
                        writer.Close()
                        bReturnTrue = True
                    Catch ex As Exception
                    End Try
                End Using
            End If
        End If
        Return bReturnTrue
    End Function
    ''' <summary>
    ''' Reads back what SerializeXmlData wrote. The type read is the declared type of the caller's
    ''' variable, so cls may still be Nothing. False, with cls left as it was, when the file cannot
    ''' be read or does not hold that type.
    ''' </summary>
    Public Function DeSerializeXmlData(Of T)(xmlPath As String, ByRef cls As T) As Boolean
        ' Any exception, such as a missing file, malformed XML or a root element of another type,
        ' is logged as an error with the path and becomes False. cls is assigned only after
        ' Deserialize returns, so a failure never leaves it half set.
        Try
            Dim x As New XmlSerializer(GetType(T))
            Using oReader As New StreamReader(xmlPath)
                cls = CType(x.Deserialize(oReader), T)
            End Using
            Return True
        Catch ex As Exception
            LOG.AddMSG("DeSerializeXmlData [" & xmlPath & "] " & ex.Message, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' JSON text of cls in sJSON, indented when bIndented (kept on one line for command-line
    ''' arguments). False when cls cannot be written.
    ''' </summary>
    Public Function glob_JSON_SerializeObject(cls As Object, ByRef sJSON As String, Optional bIndented As Boolean = False) As Boolean
        ' With bIndented False the text is a single line, for example {"A":1,"B":"x"}. Exceptions
        ' from Newtonsoft.Json, such as a self-referencing object graph, are logged and give False
        ' with sJSON unchanged.
        Try
            sJSON = Newtonsoft.Json.JsonConvert.SerializeObject(cls, If(bIndented, Newtonsoft.Json.Formatting.Indented, Newtonsoft.Json.Formatting.None))
            Return True
        Catch ex As Exception
            LOG.AddMSG("glob_JSON_SerializeObject " & ex.Message, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Parses sJSON into T and overwrites cls with the result even when that result is Nothing.
    ''' Text that deserialises to nothing, such as "null", gives False. Malformed text throws inside
    ''' Newtonsoft.Json, is logged, and also gives False.
    ''' </summary>
    Public Function glob_JSON_DeserializeObject(Of T)(sJSON As String, ByRef cls As T) As Boolean
        Try
            cls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of T)(sJSON)
            Return cls IsNot Nothing
        Catch ex As Exception
            LOG.AddMSG("glob_JSON_DeserializeObject " & ex.Message, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves glob_ProgramSettings as ProgramSettings.pgm in the ObraVia\Launchpad folder under the
    ''' user's local application data, creating that folder first. If the folder cannot be created,
    ''' nothing is written and nothing is logged.
    ''' </summary>
    Public Sub SaveGlobProgramSettings()
        LOG.AddMSG("SaveGlobProgramSettings", False)
        Dim sFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        sFolderPath = sFolderPath & "\ObraVia\Launchpad"
        Dim bAbort As Boolean = False
        'Make sure that the directory exists in the local application data
        If Not Directory.Exists(sFolderPath) Then
            Try
                Directory.CreateDirectory(sFolderPath)
            Catch ex As Exception
                bAbort = True
            End Try
        End If
        If Not bAbort Then
            sFolderPath = sFolderPath & "\ProgramSettings.pgm"
            Dim bTmp As Boolean = False
            bTmp = SerializeXmlData(sFolderPath, glob_ProgramSettings)
        End If
    End Sub
    ''' <summary>
    ''' Loads ProgramSettings.pgm from the folder SaveGlobProgramSettings writes and replaces
    ''' glob_ProgramSettings only when deserialisation gives an object. A missing file is logged but
    ''' is not a failure: the current settings are kept and validated, and True is returned. Only a
    ''' read or parse exception returns False, and then validation and the splash refresh are
    ''' skipped.
    ''' </summary>
    Public Function ReadGlobProgramSettings() As Boolean
        Dim cls As New clsProgramSettings
        Dim myXml As XmlSerializer = Nothing
        Dim sFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        sFolderPath = sFolderPath & "\ObraVia\Launchpad"
        'Make sure that the directory exists in the local application data
        If Not Directory.Exists(sFolderPath) Then
            ' Unlike the save, a failure to create the folder here is not caught and reaches the
            ' caller.
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\ProgramSettings.pgm"
        If System.IO.File.Exists(sFolderPath) Then
            Dim bAbort As Boolean = False
            Try
                myXml = New XmlSerializer(cls.GetType)
                Using oReader As New StreamReader(sFolderPath)
                    cls = CType(myXml.Deserialize(oReader), clsProgramSettings)
                    If cls IsNot Nothing Then
                        glob_ProgramSettings = cls
                    End If
                    oReader.Close()
                    oReader.Dispose()
                End Using
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("Error Deserializing Settings: " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Error Deserializing Settings: ", True)
                End If
                Return False
            End Try
            If bAbort Then
                LOG.AddMSG("modGlobals->ReadGlobProgramSettings Error 102 - Error reading settings file", True)
                Exit Function
            End If
        Else
            LOG.AddMSG("modGlobals->ReadGlobProgramSettings Error 101 - Settings File does not exist", True)
        End If
        myXml = Nothing
        cls = Nothing
        ' Runs both after a successful load and when the file is missing. A ClipDirectory on a
        ' drive that is not ready is therefore replaced before the ClipDirectory-based readers use
        ' it.
        ValidateProgramSettings()
        ' The m_ backing field of the My.Forms default instance is tested instead of
        ' My.Forms.splsh_Launchpad, because reading the property would create the splash form if
        ' it did not exist. The refresh only happens for a splash that is already there.
        If My.Forms.m_splsh_Launchpad IsNot Nothing Then
            splsh_Launchpad.RefreshMe()
        End If
        Return True

    End Function

    ''' <summary>
    ''' Writes glob_RTDSettings as RTDSettings.rtd in an RTD folder under ClipDirectory. The
    ''' EndsWith test joins the folder correctly either way: "C:\Clips\" and "C:\Clips" both give
    ''' "C:\Clips\RTD". Errors while creating the folder are not caught.
    ''' </summary>
    Public Sub SaveGlobRTDSettings()

        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "RTD"
        Else
            sFolderPath = sFolderPath & "\RTD"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\RTDSettings.rtd"
        Dim bTmp As Boolean = False
        bTmp = SerializeXmlData(sFolderPath, glob_RTDSettings)
    End Sub
    ''' <summary>
    ''' Reads RTDSettings.rtd from the same folder, creating the folder when it is absent. Success
    ''' replaces glob_RTDSettings. A missing file or a parse error is only logged, and since this
    ''' Sub reports nothing back, the previous settings simply stay in use.
    ''' </summary>
    Public Sub ReadGlobRTDSettings()
        Dim cls As New clsRTDSettings
        Dim myXml As XmlSerializer = Nothing
        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "RTD"
        Else
            sFolderPath = sFolderPath & "\RTD"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\RTDSettings.rtd"
        If System.IO.File.Exists(sFolderPath) Then
            Try
                myXml = New XmlSerializer(cls.GetType)
                Using oReader As New StreamReader(sFolderPath)
                    cls = CType(myXml.Deserialize(oReader), clsRTDSettings)
                    If cls IsNot Nothing Then
                        glob_RTDSettings = cls
                    End If
                    oReader.Close()
                    oReader.Dispose()
                End Using
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("Error Deserializing RTD Settings: " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Error Deserializing RTD Settings: ", True)
                End If
            End Try
        Else
            LOG.AddMSG("RTDSettings file is missing from [" & sFolderPath & "]", True)
        End If
        myXml = Nothing
        cls = Nothing
    End Sub

    ''' <summary>
    ''' Saves glob_RemoteServersCollection as servers.svr and returns the result of
    ''' SerializeXmlData. On first use the path is built under local application data
    ''' (ObraVia\Launchpad) and cached in glob_RemoteServerCollectionPath, so later saves and reads
    ''' reuse it.
    ''' </summary>
    Public Function SaveGlobRemoteServerSettings() As Boolean
        If glob_RemoteServerCollectionPath = "" Then
            glob_RemoteServerCollectionPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            glob_RemoteServerCollectionPath = glob_RemoteServerCollectionPath & "\ObraVia\Launchpad"
            'Make sure that the directory exists in the local application data
            If Not Directory.Exists(glob_RemoteServerCollectionPath) Then
                Directory.CreateDirectory(glob_RemoteServerCollectionPath)
            End If
            glob_RemoteServerCollectionPath = glob_RemoteServerCollectionPath & "\servers.svr"
        End If
        Return SerializeXmlData(glob_RemoteServerCollectionPath, glob_RemoteServersCollection)
    End Function
    ''' <summary>
    ''' Reads servers.svr from the same cached path and returns True only after a successful read. A
    ''' missing file gives False with an informational log entry, and a parse error gives False with
    ''' an error entry. In both cases glob_RemoteServersCollection keeps its current contents.
    ''' </summary>
    Public Function ReadGlobRemoteServerSettings() As Boolean
        If glob_RemoteServerCollectionPath = "" Then
            glob_RemoteServerCollectionPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            glob_RemoteServerCollectionPath = glob_RemoteServerCollectionPath & "\ObraVia\Launchpad"
            'Make sure that the directory exists in the local application data
            If Not Directory.Exists(glob_RemoteServerCollectionPath) Then
                Directory.CreateDirectory(glob_RemoteServerCollectionPath)
            End If
            glob_RemoteServerCollectionPath = glob_RemoteServerCollectionPath & "\servers.svr"
        End If
        If System.IO.File.Exists(glob_RemoteServerCollectionPath) Then
            Dim oReader As StreamReader = Nothing
            Dim myXml As XmlSerializer = Nothing
            Dim cls As New clsRemoteServerCollection
            Try
                myXml = New XmlSerializer(cls.GetType)
                ' This reader is opened outside a Using block, so the Catch disposes it explicitly
                ' when Deserialize throws after it was opened.
                oReader = New StreamReader(glob_RemoteServerCollectionPath)
                cls = CType(myXml.Deserialize(oReader), clsRemoteServerCollection)
                If cls IsNot Nothing Then
                    glob_RemoteServersCollection = cls
                End If
                oReader.Close()
                oReader.Dispose()
                LOG.AddMSG("Completed reading remote server collection file", False)
                Return True
            Catch ex As Exception
                If oReader IsNot Nothing Then oReader.Dispose()
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("Error Deserializing Remote server Settings: " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Error Deserializing Remote server Settings: ", True)
                End If
                Return False
            End Try
        Else
            LOG.AddMSG("Remote server list file does not exist", False)
            Return False
        End If


    End Function
    ''' <summary>
    ''' Reports whether sIPAddress:iPort is reachable through two ByRef flags: bOnline means the
    ''' host answered a ping, and bListening means a connection to the port could also be opened. A
    ''' failed ping gives False/False. A ping answer with a failed connection gives True/False. Both
    ''' succeeding gives True/True, and any exception, such as an unresolvable host name, gives
    ''' False/False.
    ''' </summary>
    Public Sub TestRemoteServer(sIPAddress As String, iPort As Integer, ByRef bOnline As Boolean, ByRef bListening As Boolean)
        ' In Visual Basic a string compared with = Nothing is also equal to "", so an empty
        ' address exits here too. A whitespace-only address is caught later by the Trim test.
        If sIPAddress = Nothing Then
            bOnline = False
            bListening = False
            Exit Sub
        End If
        ' For an Integer, Nothing is 0, so this exits on port 0. Negative ports fall through to
        ' the iPort > 0 test below.
        If iPort = Nothing Then
            bOnline = False
            bListening = False
            Exit Sub
        End If
        If Not sIPAddress.Trim = "" And iPort > 0 Then
            Try
                If My.Computer.Network.Ping(sIPAddress) Then
                    Dim tmp As New clsExternalControlClient
                    tmp.PrimaryRemoteIPAddress = sIPAddress
                    tmp.RemotePort = iPort
                    ' The test connection is closed in both outcomes; only whether it could be
                    ' opened is kept.
                    If tmp.OpenConnection(1) Then
                        bOnline = True
                        bListening = True
                        tmp.CloseConnection()
                        tmp = Nothing

                    Else
                        bOnline = True
                        bListening = False
                        tmp.CloseConnection()
                        tmp = Nothing
                    End If
                Else
                    bOnline = False
                    bListening = False
                End If
            Catch ex As Exception
                bOnline = False
                bListening = False
            End Try
        Else
            bOnline = False
            bListening = False
        End If
    End Sub
    ''' <summary>
    ''' Writes glob_BlackmagicSetings as SDISettings.blk in the DisplayLayouts folder under
    ''' ClipDirectory, the folder that also holds OutputSettings.set and BrightnessColor.clr. The
    ''' folder is created first, and the result of the write is not reported.
    ''' </summary>
    Public Sub SaveGlobSDISettings()

        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "DisplayLayouts"
        Else
            sFolderPath = sFolderPath & "\DisplayLayouts"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\SDISettings.blk"
        Dim bTmp As Boolean = False
        bTmp = SerializeXmlData(sFolderPath, glob_BlackmagicSetings)
    End Sub
    ''' <summary>
    ''' Reads SDISettings.blk and replaces glob_BlackmagicSetings on success. A missing file returns
    ''' True without a log entry and keeps the current settings. Only a parse or read exception
    ''' returns False.
    ''' </summary>
    Public Function ReadGlobSDISettings() As Boolean
        Dim cls As New clsBlackmagicSettings
        Dim myXml As XmlSerializer = Nothing
        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "DisplayLayouts"
        Else
            sFolderPath = sFolderPath & "\DisplayLayouts"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\SDISettings.blk"
        If System.IO.File.Exists(sFolderPath) Then
            Try
                myXml = New XmlSerializer(cls.GetType)
                Using oReader As New StreamReader(sFolderPath)
                    cls = CType(myXml.Deserialize(oReader), clsBlackmagicSettings)
                    If cls IsNot Nothing Then
                        glob_BlackmagicSetings = cls
                    End If
                    oReader.Close()
                    oReader.Dispose()
                End Using
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("Error Deserializing SDI Settings: " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Error Deserializing SDI Settings: ", True)
                End If
                Return False
            End Try
        End If
        myXml = Nothing
        cls = Nothing
        Return True
    End Function
    ''' <summary>
    ''' The outputs (SDI ports, NDI formats) share the DisplayLayouts folder under ClipDirectory,
    ''' as OutputSettings.set; diaNDIOutputSettings writes the same file.
    ''' </summary>
    Public Sub SaveGlobOutputSettingsFile()
        ' The folder path is built the same way as for the SDI file, so both files land side by
        ' side whether or not ClipDirectory ends in a backslash.
        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "DisplayLayouts"
        Else
            sFolderPath = sFolderPath & "\DisplayLayouts"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\OutputSettings.set"
        Dim bTmp As Boolean = False
        bTmp = SerializeXmlData(sFolderPath, glob_OutputSettings)
    End Sub
    ''' <summary>
    ''' A missing file gives the default outputs, which frmUI's Load then saves. False comes only
    ''' from a read or deserialization error.
    ''' </summary>
    Public Function Read_OutputSettings() As Boolean
        ' Unlike the other readers, this one does not create the DisplayLayouts folder. A missing
        ' folder simply means a missing file, which leads to the default outputs.
        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "DisplayLayouts"
        Else
            sFolderPath = sFolderPath & "\DisplayLayouts"
        End If
        sFolderPath = sFolderPath & "\OutputSettings.set"
        If System.IO.File.Exists(sFolderPath) Then
            ' glob_OutputSettings is passed ByRef, so a successful read replaces the module field
            ' itself. On failure DeSerializeXmlData leaves the field untouched, and its False is
            ' returned directly.
            Return DeSerializeXmlData(sFolderPath, glob_OutputSettings)
        Else
            LOG.AddMSG("OutputSettings file is missing from [" & sFolderPath & "]", False)
            glob_OutputSettings = New clsOutputs
        End If
        Return True
    End Function
    ''' <summary>
    ''' Loads BrightnessColor.clr and makes sure there is exactly one brightness/colour entry per
    ''' display before publishing the result to glob_BrightnessColorsettings. When the file is
    ''' missing, a freshly created settings object goes through the same post-processing instead. A
    ''' read or parse exception returns False and leaves the global unchanged.
    ''' </summary>
    Public Function glob_ReadBrightnessColorSettings() As Boolean
        Dim cls As New clsBrightnessColorSettings
        Dim myXml As XmlSerializer = Nothing
        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        ' ClipDirectory is trimmed here and in the save, so surrounding spaces do not end up
        ' inside the folder name.
        sFolderPath = sFolderPath.Trim
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "DisplayLayouts"
        Else
            sFolderPath = sFolderPath & "\DisplayLayouts"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\BrightnessColor.clr"
        If System.IO.File.Exists(sFolderPath) Then
            Try
                myXml = New XmlSerializer(cls.GetType)
                Using oReader As New StreamReader(sFolderPath)
                    cls = CType(myXml.Deserialize(oReader), clsBrightnessColorSettings)
                    oReader.Close()
                    oReader.Dispose()
                End Using
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("Error Deserializing BrightnessColor Settings: " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Error Deserializing BrightnessColor Settings: ", True)
                End If
                Return False
            End Try
        End If
        '*************************************  Post process of Brightness Color
        If cls IsNot Nothing Then
            If cls.clsBC IsNot Nothing Then
                'This is the normal scenario, but throw in checks to be sure
                If Displays IsNot Nothing Then
                    If Displays.Length > 0 Then
                        ' A stored array whose length differs from the display count is discarded,
                        ' not resized. With 3 stored entries and 4 displays, all three are dropped
                        ' for 4 new default entries. Matching lengths keep the stored values as
                        ' they are.
                        If Not Displays.Length = cls.clsBC.Length Then
                            cls.clsBC = Nothing
                            Dim iMax As Integer = Displays.Length
                            ReDim cls.clsBC(iMax - 1)
                            For i As Integer = 0 To Displays.Length - 1
                                cls.clsBC(i) = New clsBrightessColor
                            Next
                            glob_BrightnessColorsettings = cls
                        Else
                            glob_BrightnessColorsettings = cls
                        End If
                    End If
                End If
            Else
                'No brightness/color entries were stored - create one per display
                If Displays IsNot Nothing Then
                    If Displays.Length > 0 Then
                        Dim iMax As Integer = Displays.Length
                        ReDim cls.clsBC(iMax - 1)
                        For i As Integer = 0 To Displays.Length - 1
                            cls.clsBC(i) = New clsBrightessColor
                        Next
                        glob_BrightnessColorsettings = cls
                    End If
                End If
            End If
        End If
        '******************************** End of Post process of BrightnessColor
        myXml = Nothing
        cls = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Exits before writing when there is no settings object or no entry array; Exit Function then
    ''' returns False. Only clsBC and DaytimeModeLastUsed are copied into the new object, so every
    ''' other member is written with the default value of a fresh instance.
    ''' </summary>
    Public Function glob_SaveBrightnessColorSettings() As Boolean
        If glob_BrightnessColorsettings Is Nothing Then Exit Function
        If glob_BrightnessColorsettings.clsBC Is Nothing Then Exit Function
        Dim clsTmp As New clsBrightnessColorSettings
        clsTmp.clsBC = glob_BrightnessColorsettings.clsBC
        clsTmp.DaytimeModeLastUsed = glob_BrightnessColorsettings.DaytimeModeLastUsed
        Dim sFolderPath As String = glob_ProgramSettings.ClipDirectory
        sFolderPath = sFolderPath.Trim
        If sFolderPath.EndsWith("\") Then
            sFolderPath = sFolderPath & "DisplayLayouts"
        Else
            sFolderPath = sFolderPath & "\DisplayLayouts"
        End If
        'Make sure that the directory exists
        If Not Directory.Exists(sFolderPath) Then
            Directory.CreateDirectory(sFolderPath)
        End If
        sFolderPath = sFolderPath & "\BrightnessColor.clr"
        Return SerializeXmlData(sFolderPath, clsTmp)
    End Function
    ''' <summary>
    ''' Checks that the drive of ClipDirectory exists and is ready; DriveInfo uses the root of the
    ''' path, so "E:\Clips\" checks drive E. When it is not ready, ClipDirectory is reset to
    ''' "C:\Clips\" and saved at once so the next start reads the corrected path, and a modal
    ''' message tells the user.
    ''' </summary>
    Private Function ValidateProgramSettings() As Boolean

        Dim dr As DriveInfo = New DriveInfo(glob_ProgramSettings.ClipDirectory)
        If dr.IsReady = False Or dr.DriveType = DriveType.NoRootDirectory Then
            glob_ProgramSettings.ClipDirectory = "C:\Clips\"
            SaveGlobProgramSettings()
            Dim tmp = New diaMsgBox("The partition referenced in the settings file was invalid. Path has been set to C: Drive",
                                    "Invalid Disk", True, True, False, True, False, 1)
            tmp.ShowDialog(frmUI)
            tmp.Dispose()
        End If
    End Function
    ''' <summary>
    ''' Finds the on-screen button named "Button" followed by iTagNumber (17 gives "Button17") among
    ''' the direct children of frmUI.Panel1 to Panel10, in that order, and the first panel that has
    ''' it wins. On a hit, mb receives that control and True is returned. A negative number returns
    ''' False at once and leaves mb unchanged.
    ''' </summary>
    Public Function glob_Find_ucMediaButton(ByRef mb As ucMediaBtn, iTagNumber As Integer) As Boolean
        If iTagNumber < 0 Then
            Return False
        End If

        ' Controls.Find with searchAllChildren False looks only at the panel's own children, so a
        ' button nested inside another container on the panel is not found. Each "ButtonN" name
        ' must belong to a ucMediaBtn, because the found control is converted to that type on
        ' assignment.
        Dim tmp() As Control = frmUI.Panel1.Controls.Find("Button" & iTagNumber.ToString, False)
        If tmp IsNot Nothing And tmp.Length > 0 Then
            'Yes its on Tab1
            mb = frmUI.Panel1.Controls.Find("Button" & iTagNumber.ToString, False)(0)
        Else
            'might be on Tab2
            tmp = frmUI.Panel2.Controls.Find("Button" & iTagNumber.ToString, False)
            If tmp IsNot Nothing And tmp.Length > 0 Then
                'Yes its on Tab2
                mb = frmUI.Panel2.Controls.Find("Button" & iTagNumber.ToString, False)(0)
            Else
                'Might be on Tab3
                tmp = frmUI.Panel3.Controls.Find("Button" & iTagNumber.ToString, False)
                If tmp IsNot Nothing And tmp.Length > 0 Then
                    'Yes its on Tab3
                    mb = frmUI.Panel3.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                Else
                    tmp = frmUI.Panel4.Controls.Find("Button" & iTagNumber.ToString, False)
                    If tmp IsNot Nothing And tmp.Length > 0 Then
                        'Yes its on Tab4
                        mb = frmUI.Panel4.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                    Else
                        tmp = frmUI.Panel5.Controls.Find("Button" & iTagNumber.ToString, False)
                        If tmp IsNot Nothing And tmp.Length > 0 Then
                            'Yes its on Tab5
                            mb = frmUI.Panel5.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                        Else
                            tmp = frmUI.Panel6.Controls.Find("Button" & iTagNumber.ToString, False)
                            If tmp IsNot Nothing And tmp.Length > 0 Then
                                'Yes its on Tab6
                                mb = frmUI.Panel6.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                            Else
                                tmp = frmUI.Panel7.Controls.Find("Button" & iTagNumber.ToString, False)
                                If tmp IsNot Nothing And tmp.Length > 0 Then
                                    'Yes its on Tab7
                                    mb = frmUI.Panel7.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                                Else
                                    tmp = frmUI.Panel8.Controls.Find("Button" & iTagNumber.ToString, False)
                                    If tmp IsNot Nothing And tmp.Length > 0 Then
                                        'Yes its on Tab8
                                        mb = frmUI.Panel8.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                                    Else
                                        tmp = frmUI.Panel9.Controls.Find("Button" & iTagNumber.ToString, False)
                                        If tmp IsNot Nothing And tmp.Length > 0 Then
                                            'Yes its on Tab9
                                            mb = frmUI.Panel9.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                                        Else
                                            tmp = frmUI.Panel10.Controls.Find("Button" & iTagNumber.ToString, False)
                                            If tmp IsNot Nothing And tmp.Length > 0 Then
                                                'Yes its on Tab10
                                                mb = frmUI.Panel10.Controls.Find("Button" & iTagNumber.ToString, False)(0)
                                            Else
                                                ' Reached only after all ten panels missed. mb is
                                                ' cleared here so a value left in the caller's
                                                ' variable is not mistaken for a hit.
                                                mb = Nothing
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Controls.Find returns an array, empty when nothing matches, never Nothing, so the result
        ' depends on mb alone.
        If tmp IsNot Nothing And mb IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Publishes one button record. It repairs missing paths, fills defaults, stores the record at
    ''' ButtonItemNumber in glob_ButtonPage.MediaButtons, maps a numeric destination to a display
    ''' name and refreshes the matching ucMediaBtn for its source type. Because the array slot
    ''' receives ButtonCLS itself, the With blocks below copy the record onto the same object,
    ''' mainly trimming its strings. Early exits skip the tab refresh and the auto-save at the end.
    ''' </summary>
    Public Sub glob_ButtonAvailable(ButtonCLS As clsMediaButton, Optional bAutoSaveButtonPage As Boolean = True)
        If ButtonCLS Is Nothing Then Exit Sub
        ' Later code calls Trim and ToUpper on VideoDestination, so Nothing is turned into ""
        ' first.
        If ButtonCLS.VideoDestination Is Nothing Then ButtonCLS.VideoDestination = ""
        Dim tmpButton As ucMediaBtn
        If ButtonCLS.SRC_Type <> clsMediaButton.SRCTypes.None And ButtonCLS.SRC_Type <> clsMediaButton.SRCTypes.Linked Then
            ' A stored path that no longer exists is looked up again by file name alone under
            ' MediaDir. For example, a Video at "E:\Old\show.mov" is retried as MediaDir &
            ' "show.mov". Audio is retried under "Audio\", templates under "Templates\" and
            ' playlists under "PlayLists\". If it is not there either, the button becomes None
            ' with an empty path.
            If Not System.IO.File.Exists(ButtonCLS.SRC_Path.Trim) Then
                LOG.AddMSG("ButtonSRC [" & ButtonCLS.SRC_Path.Trim & "] Missing", True)
                ' This changes the shared MediaDir itself, so every path built from it afterwards
                ' has the separator.
                If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
                If ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.Template Then
                    If Not ButtonCLS.SRC_Path.Trim = "" Then
                        Dim fiTmp As New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                        If fiTmp IsNot Nothing Then
                            If System.IO.File.Exists(MediaDir & "Templates\" & fiTmp.Name) Then
                                ButtonCLS.SRC_Path = MediaDir & "Templates\" & fiTmp.Name.Trim
                                fiTmp = Nothing
                            Else
                                ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                                ButtonCLS.SRC_Path = ""
                            End If
                        End If
                    Else
                        ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                        ButtonCLS.SRC_Path = ""
                    End If
                ElseIf ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.Audio Then
                    If Not ButtonCLS.SRC_Path.Trim = "" Then
                        Dim fiTmp As New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                        If fiTmp IsNot Nothing Then
                            If System.IO.File.Exists(MediaDir & "Audio\" & fiTmp.Name) Then
                                ButtonCLS.SRC_Path = MediaDir & "Audio\" & fiTmp.Name.Trim
                                fiTmp = Nothing
                            Else
                                ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                                ButtonCLS.SRC_Path = ""
                            End If
                        End If
                    Else
                        ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                        ButtonCLS.SRC_Path = ""
                    End If
                ElseIf ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Or ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.BugPlaylist Or
                                            ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Then
                    If Not ButtonCLS.SRC_Path.Trim = "" Then
                        Dim fiTmp As New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                        If fiTmp IsNot Nothing Then
                            If System.IO.File.Exists(MediaDir & "PlayLists\" & fiTmp.Name) Then
                                ButtonCLS.SRC_Path = MediaDir & "PlayLists\" & fiTmp.Name.Trim
                                fiTmp = Nothing
                            Else
                                ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                                ButtonCLS.SRC_Path = ""
                            End If
                        End If
                    Else
                        ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                        ButtonCLS.SRC_Path = ""
                    End If
                ElseIf ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.Image Or ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.Video Then
                    If Not ButtonCLS.SRC_Path.Trim = "" Then
                        Dim fiTmp As New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                        If fiTmp IsNot Nothing Then
                            If System.IO.File.Exists(MediaDir & fiTmp.Name) Then
                                ButtonCLS.SRC_Path = MediaDir & fiTmp.Name.Trim
                                fiTmp = Nothing
                            Else
                                ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                                ButtonCLS.SRC_Path = ""
                            End If
                        End If
                    Else
                        ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                        ButtonCLS.SRC_Path = ""
                    End If
                    ' The thumbnail of an Image or Video is relocated the same way, into MediaDir
                    ' & "Thumbs\". If it is not there either, the whole button becomes None, even
                    ' when the media file itself was found above.
                    If Not System.IO.File.Exists(ButtonCLS.ThumbnailPath.Trim) Then
                        If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"

                        Dim tmpTmb As New System.IO.FileInfo(ButtonCLS.ThumbnailPath.Trim)
                        If tmpTmb IsNot Nothing Then
                            If System.IO.File.Exists(MediaDir & "Thumbs\" & tmpTmb.Name) Then
                                ButtonCLS.ThumbnailPath = MediaDir & "Thumbs\" & tmpTmb.Name.Trim
                                tmpTmb = Nothing
                            Else
                                ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                                ButtonCLS.SRC_Path = ""
                            End If
                        Else
                            ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None
                            ButtonCLS.SRC_Path = ""
                        End If
                    End If
                End If
            End If
        End If
        ' A swatch of -255 means the button has no colour of its own. It then takes the default
        ' swatch from Clip_Behaviour, unless that is -255 as well. Empty (None) buttons are left
        ' as they are.
        If Not ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.None Then
            If ButtonCLS.UserSelectedColorSwatch = -255 Then
                If Not glob_ProgramSettings.Clip_Behaviour.UserSelectedColorSwatch = -255 Then
                    ButtonCLS.UserSelectedColorSwatch = glob_ProgramSettings.Clip_Behaviour.UserSelectedColorSwatch
                End If
            End If
        End If
        'Check if the button has a GUID and assign one if it doesnt
        'All Buttons must have a GUID assigned to it for unique ID of the resource
        If ButtonCLS.ButtonGUID.Trim = "" Then
            ButtonCLS.ButtonGUID = Guid.NewGuid.ToString()
        End If
        '*****************************************************************************
        tmpButton = Nothing
        'need to check if Button array has been created first
        If glob_ButtonPage.MediaButtons Is Nothing Then
            ReDim glob_ButtonPage.MediaButtons(0)
            glob_ButtonPage.MediaButtons(0) = ButtonCLS
        Else
            ' When the array is too short for ButtonItemNumber, it is resized with
            ' ButtonItemNumber + 1 as its upper bound, keeping existing entries. For example, a
            ' length of 5 and item number 7 give upper bound 8, which is length 9, and the record
            ' goes into slot 7.
            If glob_ButtonPage.MediaButtons.Length <= ButtonCLS.ButtonItemNumber Then
                ReDim Preserve glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber + 1)
                glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber) = ButtonCLS
            Else
                glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber) = ButtonCLS
            End If
        End If

        'Here we need to try and resolve any renamed outzones (supressed as of 9/30/2011)
        If ButtonCLS.VideoDestination.Trim.ToUpper = "10" Then ButtonCLS.VideoDestination = "AUDIO"

        ' Any other numeric destination is read as an index into Displays and replaced by that
        ' display's name, trimmed and upper-cased; "1" becomes the name of Displays(1). An index
        ' with no display, or no Displays at all, ends the call here without updating the screen
        ' or saving. Numeric destinations of Linked buttons become "LINK" instead.
        If IsNumeric(ButtonCLS.VideoDestination) And ButtonCLS.SRC_Type <> clsMediaButton.SRCTypes.Linked Then
            If Displays Is Nothing Then
                Exit Sub
            Else
                Dim bFound As Boolean = False
                For i As Integer = 0 To Displays.Length - 1
                    If i = CInt(ButtonCLS.VideoDestination) Then
                        ButtonCLS.VideoDestination = Displays(i).DisplayName.Trim.ToUpper
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    LOG.AddMSG("Error Reading the button page", True)
                    Exit Sub
                End If
            End If
        ElseIf IsNumeric(ButtonCLS.VideoDestination) And ButtonCLS.SRC_Type = clsMediaButton.SRCTypes.Linked Then
            ButtonCLS.VideoDestination = "LINK"
        End If

        ' Each Case below follows the same pattern. It stops if the source file is gone, copies
        ' the record onto the slot and finds the ucMediaBtn of the same number. It then sets that
        ' control's label, thumbnail image, channel colour, swatch colour and behaviour flags and
        ' calls Update. Any exception in these steps is logged as a non-error message, and the
        ' method carries on with the tab refresh and save.
        Try
            Select Case ButtonCLS.SRC_Type
                Case clsMediaButton.SRCTypes.Audio
                    'check if this file is missing or not
                    If Not System.IO.File.Exists(ButtonCLS.SRC_Path) Then
                        Exit Sub
                    End If
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .LoopMedia = ButtonCLS.LoopMedia
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim iTmp = ButtonCLS.ButtonItemNumber
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False
                    Try
                        fiTmp = New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    ' The label is the description when there is one, otherwise the file name with
                    ' its extension removed: "intro.wav" gives "intro". Replace removes every
                    ' occurrence of the extension text, so "a.wav.wav" gives "a".
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Replace(fiTmp.Extension.ToString, "")
                    End If
                    fiTmp = Nothing
                    ' Audio buttons always show the built-in speaker image on a white channel
                    ' colour rather than a media thumbnail. Clone gives each button its own image
                    ' object.
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Thumb_speaker.Clone
                    tmpButton.ChannelColor = Color.White
                    ' A swatch number indexes glob_ProgramSettings.iColorSwatches, which holds
                    ' ARGB integers; swatch 2 with five swatches uses iColorSwatches(2). A swatch
                    ' past the end leaves the control's user colour unchanged. A negative swatch,
                    ' -255 included, gives the neutral grey 164,164,164.
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.TransitionName = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionName.Trim
                    tmpButton.MediaType = ucMediaBtn.SRCTypes.Audio
                    tmpButton.Update()
                Case clsMediaButton.SRCTypes.Linked
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .LoopMedia = ButtonCLS.LoopMedia
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False

                    Try
                        ' For Linked buttons the label falls back to the file name of the
                        ' thumbnail path, with its extension, not to the source path. The image is
                        ' the link icon on a dark khaki channel colour.
                        fiTmp = New System.IO.FileInfo(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Trim
                    End If
                    fiTmp = Nothing
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Link.Clone
                    tmpButton.ChannelColor = Color.DarkKhaki
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.ShowBug = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ShowOnBackgroundLayer
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    tmpButton.TransitionName = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionName.Trim
                    tmpButton.TransitionCurve = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionCurve.Trim
                    tmpButton.TransitionDuration = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionDuration
                    tmpButton.Update()
                Case clsMediaButton.SRCTypes.Template
                    'check if this file is missing or not
                    If Not System.IO.File.Exists(ButtonCLS.SRC_Path) Then
                        Exit Sub
                    End If
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .LoopMedia = ButtonCLS.LoopMedia
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim iTmp = ButtonCLS.ButtonItemNumber
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False

                    Try
                        fiTmp = New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Replace(fiTmp.Extension.ToString, "")
                    End If
                    fiTmp = Nothing
                    ' Template buttons show the built-in template image instead of reading a
                    ' thumbnail file.
                    If glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type = clsMediaButton.SRCTypes.Template Then
                        tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Template.Clone
                    ElseIf glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Then
                        If glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Then
                            If CDbl(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).VideoDestination) = 10 Then
                                tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.AudioPlaylist.Clone
                            Else
                                tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.VideoPlaylist.Clone
                            End If
                        End If
                    Else
                        If System.IO.File.Exists(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath) Then
                            Dim bmpTmp As Bitmap = Bitmap.FromFile(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath)
                            tmpButton.picbox_ThumbNail.BackgroundImage = New Bitmap(CType(bmpTmp.Clone, Image))
                            bmpTmp.Dispose()
                            bmpTmp = Nothing
                        End If
                    End If

                    ' The channel colour comes from the play control whose display name matches
                    ' the destination, through glob_GetIDColorFromName.
                    tmpButton.ChannelColor = glob_GetIDColorFromName(ButtonCLS.VideoDestination)
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.ShowBug = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ShowOnBackgroundLayer
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    '********************************************************
                    '*************************  This band of code resets the names of the trans. curve
                    Dim TransitionCurve, TransitionName As String
                    Dim TransitionDuration As Double
                    TransitionName = ButtonCLS.TransitionName.Trim
                    TransitionCurve = ButtonCLS.TransitionCurve.Trim
                    TransitionDuration = ButtonCLS.TransitionDuration
                    tmpButton.TransitionCurve = TransitionCurve
                    tmpButton.TransitionName = TransitionName
                    tmpButton.TransitionDuration = TransitionDuration
                    TransitionName = Nothing
                    TransitionCurve = Nothing
                    TransitionDuration = Nothing
                    '************************************   End
                    tmpButton.Update()
                Case clsMediaButton.SRCTypes.VideoPlaylist
                    'check if this file is missing or not
                    If Not System.IO.File.Exists(ButtonCLS.SRC_Path) Then
                        Exit Sub
                    End If
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .LoopMedia = ButtonCLS.LoopMedia
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .RenderAudio = ButtonCLS.RenderAudio
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .ResizeMethod = ButtonCLS.ResizeMethod
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim iTmp = ButtonCLS.ButtonItemNumber
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False
                    Try
                        fiTmp = New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Replace(fiTmp.Extension.ToString, "")
                    End If
                    fiTmp = Nothing
                    tmpButton.ChannelColor = glob_GetIDColorFromName(ButtonCLS.VideoDestination)
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    ' Video playlists always show the built-in playlist image. RenderAudio and
                    ' ResizeMethod are passed to the control so it reflects the stored playback
                    ' options.
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.VideoPlaylist.Clone
                    tmpButton.ShowBug = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ShowOnBackgroundLayer
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    tmpButton.RenderAudio = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).RenderAudio
                    tmpButton.ResizeMethod = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ResizeMethod
                    tmpButton.Update()
                ' Bug playlists mirror the video playlist case but carry no RenderAudio or
                ' ResizeMethod. Their channel colour still follows the destination display.
                Case clsMediaButton.SRCTypes.BugPlaylist

                    If Not System.IO.File.Exists(ButtonCLS.SRC_Path) Then
                        Exit Sub
                    End If
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .LoopMedia = ButtonCLS.LoopMedia
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim iTmp = ButtonCLS.ButtonItemNumber
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False
                    Try
                        fiTmp = New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Replace(fiTmp.Extension.ToString, "")
                    End If
                    fiTmp = Nothing
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.Bug_Playlist
                    tmpButton.ChannelColor = glob_GetIDColorFromName(ButtonCLS.VideoDestination)
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.ShowBug = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ShowOnBackgroundLayer
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    tmpButton.Update()

                Case clsMediaButton.SRCTypes.AudioPlaylist

                    If Not System.IO.File.Exists(ButtonCLS.SRC_Path) Then
                        Exit Sub
                    End If
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .LoopMedia = ButtonCLS.LoopMedia
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    '***********************************   Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim iTmp = ButtonCLS.ButtonItemNumber
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False
                    Try
                        fiTmp = New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Replace(fiTmp.Extension.ToString, "")
                    End If
                    fiTmp = Nothing
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.AudioPlaylist.Clone
                    tmpButton.ChannelColor = Color.White
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    ' Audio playlists always use the white channel colour and never show the bug
                    ' marker, whatever ShowOnBackgroundLayer holds.
                    tmpButton.ShowBug = False
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.TransitionName = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionName.Trim
                    tmpButton.TransitionCurve = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionCurve.Trim
                    tmpButton.TransitionDuration = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).TransitionDuration
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    tmpButton.Update()
                ' Images and videos copy the full set of playback options. This includes
                ' AutoStart, AutoCloseAtEnd, HotKeyChar and ClipStopMethod, which the other local
                ' types do not carry.
                Case clsMediaButton.SRCTypes.Image, clsMediaButton.SRCTypes.Video
                    'check if this file is missing or not
                    If Not System.IO.File.Exists(ButtonCLS.SRC_Path) Then
                        Exit Sub
                    End If
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = ButtonCLS.VideoDestination
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .ImageDelay = ButtonCLS.ImageDelay
                        .ThumbnailPath = ButtonCLS.ThumbnailPath.Trim
                        .LoopMedia = ButtonCLS.LoopMedia
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .AutoCloseAtEnd = ButtonCLS.AutoCloseAtEnd
                        .AutoStart = ButtonCLS.AutoStart
                        .HotKeyChar = ButtonCLS.HotKeyChar
                        .RenderAudio = ButtonCLS.RenderAudio
                        .ClipStopMethod = ButtonCLS.ClipStopMethod
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .ResizeMethod = ButtonCLS.ResizeMethod
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim iTmp = ButtonCLS.ButtonItemNumber
                    Dim fiTmp As System.IO.FileInfo = Nothing
                    Dim bAbort As Boolean = False
                    Try
                        fiTmp = New System.IO.FileInfo(ButtonCLS.SRC_Path.Trim)
                    Catch ex As Exception
                        bAbort = True
                    End Try
                    If bAbort Then
                        Exit Sub
                    End If
                    If fiTmp Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.ToString.Replace(fiTmp.Extension.ToString, "")
                    End If
                    '********************************************************  if in the future we need to, we should be able to check for multiple pic types here
                    'check if there is a valid thumbnail for this media button already, if not - check if the 
                    'ByteMarker thumb exists or not
                    If Not glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type = clsMediaButton.SRCTypes.Template Then
                        If Not glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Then
                            'It is not a template or a playlist
                            If Not System.IO.File.Exists(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath) Then
                                ' The extension is dropped from the file name, so
                                ' "clip.mov" gives "clip". That is looked up as ClipDirectory &
                                ' "Thumbs\clip.bmp", then .jpg, then .png, and the first file
                                ' found wins. ClipDirectory must end with a backslash, because
                                ' "Thumbs\" is appended with no separator.
                                Dim sBmp As String = glob_ProgramSettings.ClipDirectory & "Thumbs\" & System.IO.Path.GetFileNameWithoutExtension(fiTmp.Name) & ".bmp"
                                Dim sJpg As String = glob_ProgramSettings.ClipDirectory & "Thumbs\" & System.IO.Path.GetFileNameWithoutExtension(fiTmp.Name) & ".jpg"
                                Dim sPng As String = glob_ProgramSettings.ClipDirectory & "Thumbs\" & System.IO.Path.GetFileNameWithoutExtension(fiTmp.Name) & ".png"

                                If System.IO.File.Exists(sBmp) Then
                                    glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath = sBmp.Trim
                                ElseIf System.IO.File.Exists(sJpg) Then
                                    glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath = sJpg.Trim
                                ElseIf System.IO.File.Exists(sPng) Then
                                    glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath = sPng.Trim
                                End If
                                sBmp = Nothing
                                sJpg = Nothing
                            End If
                        End If
                    End If
                    tmpButton.ChannelColor = glob_GetIDColorFromName(ButtonCLS.VideoDestination.Trim.ToUpper)
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.ShowBug = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ShowOnBackgroundLayer
                    tmpButton.RenderAudio = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).RenderAudio
                    ' The thumbnail path found by the Thumbs search above is handed to the
                    ' control. Only this case sets ThumbNailPath to a path; the None case empties
                    ' it.
                    tmpButton.ThumbNailPath = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ThumbnailPath.Trim
                    tmpButton.ResizeMethod = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ResizeMethod
                    tmpButton.Update()

                    If glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type = clsMediaButton.SRCTypes.Template Then
                        'No need to build a thumbnail for the template file. It already has one with a transparency
                    End If
                    fiTmp = Nothing
                ' Remote buttons have no local file, so there is no existence check and no
                ' FileInfo. The label falls back to the whole SRC_Path, the channel colour is
                ' black and the image is the remote-button icon. The remote command, surface and
                ' primary/backup addresses are copied with the rest of the record.
                Case clsMediaButton.SRCTypes.RemoteClip, clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteAudio,
                     clsMediaButton.SRCTypes.RemoteVideoPlaylist, clsMediaButton.SRCTypes.RemoteBugPlaylist, clsMediaButton.SRCTypes.RemoteAudioPlaylist
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .SRC_Type = ButtonCLS.SRC_Type
                        .LoopMedia = ButtonCLS.LoopMedia
                        .ShowOnBackgroundLayer = ButtonCLS.ShowOnBackgroundLayer
                        .TransitionName = ButtonCLS.TransitionName.Trim
                        .TransitionCurve = ButtonCLS.TransitionCurve.Trim
                        .TransitionDuration = ButtonCLS.TransitionDuration
                        .AutoCloseAtEnd = ButtonCLS.AutoCloseAtEnd
                        .AutoStart = ButtonCLS.AutoStart
                        .HotKeyChar = ButtonCLS.HotKeyChar
                        .RenderAudio = ButtonCLS.RenderAudio
                        .Remote_Command = ButtonCLS.Remote_Command.Trim
                        .Remote_SurfaceIndex = ButtonCLS.Remote_SurfaceIndex
                        .Remote_SurfaceName = ButtonCLS.Remote_SurfaceName
                        .Remote_PrimaryIP = ButtonCLS.Remote_PrimaryIP.Trim
                        .Remote_BackupIP = ButtonCLS.Remote_BackupIP.Trim
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .ResizeMethod = ButtonCLS.ResizeMethod
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = ButtonCLS.SRC_Path.Trim
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    tmpButton.ChannelColor = Color.Black
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.MediaType = CType(glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).SRC_Type, ucMediaBtn.SRCTypes)
                    tmpButton.LoopAlways = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).LoopMedia
                    tmpButton.ShowBug = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ShowOnBackgroundLayer
                    tmpButton.RenderAudio = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).RenderAudio
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.RemoteButton.Clone
                    tmpButton.ResizeMethod = glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ResizeMethod
                    tmpButton.Update()
                ' Command buttons keep only their command path, description and swatch from the
                ' record. VideoDestination and ThumbnailPath become the marker "CMD", and the
                ' loop, transition and stop settings come from the program's Clip_Behaviour
                ' defaults rather than the record. The control shows the command image on a light
                ' blue channel colour.
                Case clsMediaButton.SRCTypes.ExternalTcpCmd
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .ThumbnailPath = "CMD"
                        .VideoDestination = "CMD"
                        .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                        .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName.Trim
                        .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve.Trim
                        .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                        .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    If glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ButtonGUID.Trim = "" Then
                        glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ButtonGUID = Guid.NewGuid.ToString
                    End If
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    ' This FileInfo is built without its own Try. A malformed command path throws
                    ' into the outer handler, which logs it and skips the rest of this case.
                    Dim fiTmp As New FileInfo(ButtonCLS.SRC_Path)
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.Replace(fiTmp.Extension, "")
                    End If
                    fiTmp = Nothing
                    tmpButton.MediaType = ucMediaBtn.SRCTypes.ExternalCMD
                    tmpButton.ChannelColor = Color.LightBlue
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.LoopAlways = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    tmpButton.TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName.Trim
                    tmpButton.TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve.Trim
                    tmpButton.TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.btnCommand.Clone
                    tmpButton.Update()
                ' Start-process buttons work like command buttons, with the marker "PRC" in
                ' VideoDestination and ThumbnailPath and the StartProcess media type on the
                ' control.
                Case clsMediaButton.SRCTypes.StartProcess
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .SRC_Type = clsMediaButton.SRCTypes.StartProcess
                        .SRC_Path = ButtonCLS.SRC_Path.Trim
                        .ThumbnailPath = "PRC"
                        .VideoDestination = "PRC"
                        .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                        .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName.Trim
                        .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve.Trim
                        .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                        .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                        .ButtonDescription = ButtonCLS.ButtonDescription
                        .UserSelectedColorSwatch = ButtonCLS.UserSelectedColorSwatch
                    End With
                    If glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ButtonGUID.Trim = "" Then
                        glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber).ButtonGUID = Guid.NewGuid.ToString
                    End If
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    Dim fiTmp As New FileInfo(ButtonCLS.SRC_Path)
                    If Not ButtonCLS.ButtonDescription.Trim = "" Then
                        tmpButton.ThumbNailLabel = ButtonCLS.ButtonDescription.Trim
                    Else
                        tmpButton.ThumbNailLabel = fiTmp.Name.Replace(fiTmp.Extension, "")
                    End If
                    fiTmp = Nothing
                    tmpButton.MediaType = ucMediaBtn.SRCTypes.StartProcess
                    tmpButton.ChannelColor = Color.LightBlue
                    If ButtonCLS.UserSelectedColorSwatch >= 0 Then
                        If Not glob_ProgramSettings.iColorSwatches Is Nothing Then
                            If glob_ProgramSettings.iColorSwatches.Length > ButtonCLS.UserSelectedColorSwatch Then
                                tmpButton.UserColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(ButtonCLS.UserSelectedColorSwatch))
                            End If
                        End If
                    Else
                        tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    End If
                    tmpButton.LoopAlways = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    tmpButton.TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName.Trim
                    tmpButton.TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve.Trim
                    tmpButton.TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    tmpButton.picbox_ThumbNail.BackgroundImage = Global.IxmeVik.My.Resources.Resources.btnCommand.Clone
                    tmpButton.Update()
                ' Clearing a slot empties the record's identity and paths. The control's current
                ' thumbnail image is disposed before it is dropped, so its resources are released,
                ' and both colours go to the neutral grey. Behaviour fields such as LoopMedia and
                ' the transitions are not reset on the record.
                Case clsMediaButton.SRCTypes.None
                    ButtonCLS.ButtonGUID = ""
                    With glob_ButtonPage.MediaButtons(ButtonCLS.ButtonItemNumber)
                        .VideoDestination = Nothing
                        .SRC_Path = ""
                        .SRC_Type = clsMediaButton.SRCTypes.None
                        .ImageDelay = Nothing
                        .ThumbnailPath = ""
                        .ButtonGUID = ""
                        .ButtonDescription = ""
                        .ResizeMethod = Nothing
                    End With
                    'Update the UserControl Button
                    If Not glob_Find_ucMediaButton(tmpButton, ButtonCLS.ButtonItemNumber) Then
                        Exit Sub
                    End If
                    If tmpButton Is Nothing Then
                        Exit Sub
                    End If
                    tmpButton.ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                    tmpButton.Text = ""
                    If tmpButton.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
                        tmpButton.picbox_ThumbNail.BackgroundImage.Dispose()
                        tmpButton.picbox_ThumbNail.BackgroundImage = Nothing
                    End If
                    tmpButton.ThumbNailLabel = ""
                    tmpButton.ResizeMethod = Nothing
                    tmpButton.ThumbNailPath = ""
                    tmpButton.ChannelColor = Color.FromArgb(255, 164, 164, 164)
                    tmpButton.UserColor = Color.FromArgb(255, 164, 164, 164)
                    tmpButton.MediaType = ucMediaBtn.SRCTypes.None
                    tmpButton.Update()
                ' Any other source type, RemoteLinkItem for example, is stored in the array above
                ' but leaves the on-screen button as it was.
                Case Else
            End Select
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("modGlobals:ButtonAvailable " & ex.Message.ToString, False)
            Else
                LOG.AddMSG("modGlobals:ButtonAvailable ", False)
            End If
        End Try
        ' The checked tab's panel is brought to the front again. These checks cover tabs 1 to 7.
        If frmUI.rbtnTab1.Checked Then frmUI.Panel1.BringToFront()
        If frmUI.rbtnTab2.Checked Then frmUI.Panel2.BringToFront()
        If frmUI.rbtnTab3.Checked Then frmUI.Panel3.BringToFront()
        If frmUI.rbtnTab4.Checked Then frmUI.Panel4.BringToFront()
        If frmUI.rbtnTab5.Checked Then frmUI.Panel5.BringToFront()
        If frmUI.rbtnTab6.Checked Then frmUI.Panel6.BringToFront()
        If frmUI.rbtnTab7.Checked Then frmUI.Panel7.BringToFront()
        ' The whole page is saved after each non-empty button when bAutoSaveButtonPage is True.
        ' Clearing a button to None never triggers the save here.
        If bAutoSaveButtonPage Then
            If ButtonCLS.SRC_Type <> clsMediaButton.SRCTypes.None Then
                frmUI.SaveButtonPage(False, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes text usable inside a file or folder name by trimming it and replacing each listed
    ''' punctuation character with an underscore; spaces, letters and digits stay. For example,
    ''' "Show: Part 1.2" gives "Show_ Part 1_2". The dot is replaced too, so pass the name without
    ''' its extension. Text2Clean must not be Nothing, because Trim is called on it.
    ''' </summary>
    Public Function CleanString4Paths(ByVal Text2Clean As String) As String
        Dim sTmp As String = Text2Clean.Trim
        sTmp = sTmp.Replace("\", "_")
        sTmp = sTmp.Replace("/", "_")
        sTmp = sTmp.Replace(":", "_")
        sTmp = sTmp.Replace("~", "_")
        sTmp = sTmp.Replace("`", "_")
        sTmp = sTmp.Replace("!", "_")
        sTmp = sTmp.Replace("@", "_")
        sTmp = sTmp.Replace("#", "_")
        sTmp = sTmp.Replace("$", "_")
        sTmp = sTmp.Replace("%", "_")
        sTmp = sTmp.Replace("^", "_")
        sTmp = sTmp.Replace("&", "_")
        sTmp = sTmp.Replace("*", "_")
        sTmp = sTmp.Replace("(", "_")
        sTmp = sTmp.Replace(")", "_")
        sTmp = sTmp.Replace("=", "_")
        sTmp = sTmp.Replace("+", "_")
        sTmp = sTmp.Replace("|", "_")
        sTmp = sTmp.Replace("'", "_")
        sTmp = sTmp.Replace(";", "_")
        sTmp = sTmp.Replace("?", "_")
        sTmp = sTmp.Replace(">", "_")
        sTmp = sTmp.Replace(".", "_")
        sTmp = sTmp.Replace("<", "_")
        sTmp = sTmp.Replace(",", "_")
        sTmp = sTmp.Replace("""", "_")
        Return sTmp
    End Function
    ''' <summary>
    ''' Finds the play control in frmUI.ucPlayCntrl whose DisplayName matches sDisplayName, ignoring
    ''' case and surrounding spaces, and converts its ID_Color ARGB integer to a Color; the first
    ''' match wins. When nothing matches, the miss is logged and the function ends without Return,
    ''' so the caller gets the default Color (Color.Empty). The same happens, without a log entry,
    ''' when ucPlayCntrl is Nothing.
    ''' </summary>
    Public Function glob_GetIDColorFromName(ByVal sDisplayName As String) As Color
        If Not frmUI.ucPlayCntrl Is Nothing Then
            Dim bFound As Boolean = False
            Dim iGoodIndex As Integer
            For i As Integer = 0 To frmUI.ucPlayCntrl.Length - 1
                If frmUI.ucPlayCntrl(i).DisplayName.Trim.ToUpper = sDisplayName.Trim.ToUpper Then
                    bFound = True
                    iGoodIndex = i
                    Exit For
                End If
            Next
            If bFound Then
                Return Color.FromArgb(frmUI.ucPlayCntrl(iGoodIndex).ID_Color)
            Else
                LOG.AddMSG("ID Color Could not be found for [" & sDisplayName & "]", True)
            End If
        End If
    End Function
    ''' <summary>
    ''' Maps a display name to its index in Displays, ignoring case. "AUDIO" maps to
    ''' Displays.Length, one past the last display, so 4 displays give 4. A name that is not found,
    ''' or no displays at all, gives 0, the same number as the first display;
    ''' glob_GetDisplayIndexFromName returns -1 for that case instead.
    ''' </summary>
    Public Function glob_GetIndexFromName(ByVal sDisplayName As String) As Integer
        If sDisplayName.Trim.ToUpper = "AUDIO" Then
            If Not Displays Is Nothing Then
                If Displays.Length > 0 Then
                    Return Displays.Length
                End If
            End If
        End If
        Dim bFound As Boolean = False
        Dim iGoodIndex As Integer
        If Displays IsNot Nothing AndAlso Displays.Length > 0 Then
            For i As Integer = 0 To Displays.Length - 1
                If Displays(i).DisplayName.Trim.ToLower = sDisplayName.Trim.ToLower Then
                    bFound = True
                    iGoodIndex = i
                    Exit For
                End If
            Next
        End If
        If bFound Then
            Return iGoodIndex
        Else
            ' Nothing assigned to an Integer is 0, so a miss returns 0.
            iGoodIndex = Nothing
            Return iGoodIndex
        End If
    End Function
    ''' <summary>
    ''' True when any display in Displays has this name, ignoring case and surrounding spaces, and
    ''' False when Displays is Nothing. sDisplayName must not be Nothing, because Trim is called on
    ''' it.
    ''' </summary>
    Public Function glob_DoesDisplayExist(ByVal sDisplayName As String) As Boolean
        Dim bFound As Boolean = False
        Dim iGoodIndex As Integer
        If Not Displays Is Nothing Then
            For i As Integer = 0 To Displays.Length - 1
                If Displays(i).DisplayName.Trim.ToLower = sDisplayName.Trim.ToLower Then
                    bFound = True
                    iGoodIndex = i
                    Exit For
                End If
            Next
        End If
        Return bFound
    End Function
    ''' <summary>
    ''' Nothing or an empty path gives False.
    ''' </summary>
    Public Function glob_FileExists(ByVal sPath As String) As Boolean
        Return File.Exists(sPath)
    End Function
    ''' <summary>
    ''' Index in Displays (and in the play controls, which follow the same order) of the display
    ''' named sDisplayName, ignoring case and surrounding spaces; -1 when there is none.
    ''' </summary>
    Public Function glob_GetDisplayIndexFromName(ByVal sDisplayName As String) As Integer
        ' Entries of Displays that are Nothing are skipped rather than throwing, and the first
        ' matching index is returned. With names "Left", "Center" and "Right", the text " center "
        ' gives 1.
        If Displays Is Nothing OrElse sDisplayName Is Nothing Then Return -1
        For i As Integer = 0 To Displays.Length - 1
            If Displays(i) IsNot Nothing AndAlso Displays(i).DisplayName.Trim.ToLower = sDisplayName.Trim.ToLower Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' The thumbnail that frmImport made for a media file is MediaDir &amp; "Thumbs\" &amp; its name
    ''' without extension &amp; ".jpg". sPath may be the media file or an old thumbnail path. "" when
    ''' that thumbnail does not exist.
    ''' </summary>
    Public Function glob_FindThumbnailPath(ByVal sPath As String) As String
        If String.IsNullOrWhiteSpace(sPath) Then Return String.Empty
        ' Backslashes are turned into forward slashes before the name is taken; Path accepts both
        ' as separators on Windows. So "E:\Clips\show.mov" gives "show" and the candidate MediaDir
        ' & "Thumbs\show.jpg". Only the .jpg form is tried, and MediaDir must already end with a
        ' backslash.
        Dim sThumb As String = MediaDir & "Thumbs\" & Path.GetFileNameWithoutExtension(sPath.Trim.Replace("\", "/")) & ".jpg"
        If glob_FileExists(sThumb) Then Return sThumb
        Return String.Empty
    End Function
    ''' <summary>
    ''' Loads an image without keeping the file open or locked. The decoded image is copied into a
    ''' new Bitmap while the stream is still open, then the temporary image and the stream are both
    ''' disposed. Any failure, such as a missing file or data that is not an image, gives Nothing.
    ''' </summary>
    Public Function SafeImageFromFile(filePath As String) As Image
        Try
            Using stream As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using loaded As Image = Image.FromStream(stream)
                    Return New Bitmap(loaded)
                End Using
            End Using
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Windows keeps the device names CON, PRN, AUX, NUL, COM1-COM9 and LPT1-LPT9 from being file
    ''' names, with or without an extension. Such a name gives "", any other text comes back as it
    ''' was.
    ''' </summary>
    Public Function CleanStrings4ReservedNames(ByVal Text2Clean As String) As String
        ' Only the part before the first dot counts, trimmed and upper-cased. "nul.txt", " Com3 "
        ' and "lpt9.log" give "", while "COM0", "COM10" and "console" come back unchanged.
        ' Text2Clean must not be Nothing.
        Dim sBase As String = Text2Clean.Trim.Split("."c)(0).Trim.ToUpper
        If sBase = "CON" Or sBase = "PRN" Or sBase = "AUX" Or sBase = "NUL" Then Return String.Empty
        If sBase.Length = 4 AndAlso (sBase.StartsWith("COM") Or sBase.StartsWith("LPT")) AndAlso sBase(3) >= "1"c AndAlso sBase(3) <= "9"c Then Return String.Empty
        Return Text2Clean
    End Function
    ''' <summary>
    ''' The button control's type for a button's source type. The values agree up to BugPlaylist;
    ''' every remote kind is Remote.
    ''' </summary>
    Public Function glob_ControlMediaType(ByVal eSRCType As clsMediaButton.SRCTypes) As ucMediaBtn.SRCTypes
        ' Local types pass through by number in Case Else, so the two enums must keep equal values
        ' for those members. The remote, command and process kinds are mapped explicitly.
        Select Case eSRCType
            Case clsMediaButton.SRCTypes.RemoteClip, clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteAudio,
                 clsMediaButton.SRCTypes.RemoteVideoPlaylist, clsMediaButton.SRCTypes.RemoteBugPlaylist,
                 clsMediaButton.SRCTypes.RemoteAudioPlaylist, clsMediaButton.SRCTypes.RemoteLinkItem
                Return ucMediaBtn.SRCTypes.Remote
            Case clsMediaButton.SRCTypes.ExternalTcpCmd
                Return ucMediaBtn.SRCTypes.ExternalCMD
            Case clsMediaButton.SRCTypes.StartProcess
                Return ucMediaBtn.SRCTypes.StartProcess
            Case Else
                Return CType(eSRCType, ucMediaBtn.SRCTypes)
        End Select
    End Function
    ''' <summary>
    ''' Gives btn the behaviour that diaMediaBtnOptions keeps as the default in
    ''' glob_ProgramSettings.Clip_Behaviour. The button's identity, source and remote target stay
    ''' its own.
    ''' </summary>
    Public Sub glob_MediaButton_ApplyDefaultProperties(ByVal btn As clsMediaButton)
        ' def is the live Clip_Behaviour object, not a copy. This method only reads from it, so
        ' the defaults themselves are not changed.
        Dim def As clsMediaButton = glob_ProgramSettings.Clip_Behaviour
        btn.UserSelectedColorSwatch = def.UserSelectedColorSwatch
        btn.TransitionName = def.TransitionName
        btn.TransitionCurve = def.TransitionCurve
        btn.TransitionDuration = def.TransitionDuration
        btn.ResizeMethod = def.ResizeMethod
        btn.LoopMedia = def.LoopMedia
        btn.ShowOnBackgroundLayer = def.ShowOnBackgroundLayer
        btn.RenderAudio = def.RenderAudio
        btn.AutoCloseAtEnd = def.AutoCloseAtEnd
        btn.HotKeyChar = def.HotKeyChar
        btn.ClipStopMethod = def.ClipStopMethod
        btn.AutoStart = def.AutoStart
    End Sub
    ''' <summary>
    ''' Starts sExePath with sArguments in the given window style; a failure is only logged.
    ''' </summary>
    Public Sub glob_StartExternalProcess(ByVal sExePath As String, ByVal sArguments As String, ByVal eWindowStyle As ProcessWindowStyle)
        Try
            ' The arguments are passed as one string, so paths containing spaces need their own
            ' quotes inside sArguments.
            Dim psi As New ProcessStartInfo(sExePath, sArguments)
            psi.WindowStyle = eWindowStyle
            Process.Start(psi)
            LOG.AddMSG("Started process [" & sExePath & "] [" & sArguments & "]", False)
        Catch ex As Exception
            LOG.AddMSG("glob_StartExternalProcess [" & sExePath & "] " & ex.Message, True)
        End Try
    End Sub
    ''' <summary>
    ''' True when the current Windows identity is in the built-in Administrators role. Under User
    ''' Account Control a non-elevated process runs with a filtered token, so this is True only when
    ''' the program was started elevated.
    ''' </summary>
    Public Function glob_IsAppRunningAsAdmin() As Boolean
        Dim myPrincipal As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
        Return myPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function
    ''' <summary>
    ''' The operating system's full name, e.g. "Microsoft Windows 10 Pro".
    ''' </summary>
    Public Function glob_GetWindowsVersion() As String
        Return My.Computer.Info.OSFullName
    End Function
    ''' <summary>
    ''' The inputs that the SDI ports were given (AssignDecklinkInputDevices), in port order.
    ''' </summary>
    Public Sub CreateListOfAvailableInputDevices()
        ' The list is rebuilt from scratch on each call: it is cleared, then filled from SDI_1 to
        ' SDI_4 with each non-empty Input_DeviceName. Two ports with the same device name give two
        ' entries, and the result is logged as one comma-separated line.
        glob_OutputSettings.lstAvailableInputDeviceNames.Clear()
        For Each sdi As clsOutputs.SDIOutput In {glob_OutputSettings.SDI_1, glob_OutputSettings.SDI_2, glob_OutputSettings.SDI_3, glob_OutputSettings.SDI_4}
            If Not String.IsNullOrEmpty(sdi.Input_DeviceName) Then glob_OutputSettings.lstAvailableInputDeviceNames.Add(sdi.Input_DeviceName)
        Next
        LOG.AddMSG("Available input devices: " & String.Join(", ", glob_OutputSettings.lstAvailableInputDeviceNames), False)
    End Sub
    ''' <summary>
    ''' Fills the two shared grid styles. Both use 12-point Arial with white text on the dark
    ''' background. The column style wraps text and keeps its selection dark with light grey text;
    ''' the cell style does not wrap and highlights its selection in the channel blue with orange
    ''' text. Each call creates new Font objects for both styles.
    ''' </summary>
    Public Sub glob_SetupDatagridStyle()
        With glob_DataGridViewColumnStyle
            .Alignment = DataGridViewContentAlignment.MiddleLeft
            .BackColor = _ObraVia_Black
            .Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point, 0)
            .ForeColor = _ObraVia_White
            .SelectionBackColor = _ObraVia_Black
            .SelectionForeColor = _ObraVia_LightGrey
            .WrapMode = DataGridViewTriState.True
        End With
        With glob_DataGridViewCellStyle
            .Alignment = DataGridViewContentAlignment.MiddleLeft
            .BackColor = _ObraVia_Black
            .Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point, 0)
            .ForeColor = _ObraVia_White
            .SelectionBackColor = _ObraVia_Blue
            .SelectionForeColor = _ObraVia_Orange
            .WrapMode = DataGridViewTriState.False
        End With
    End Sub
    ''' <summary>
    ''' Normalises a name to title case in the order "First Last". With a comma, the text before the
    ''' first comma is the last name: "DOE, JANE" gives sName "Jane Doe", sLastName "Doe" and
    ''' sFirstName "Jane". Without a comma, the first space splits first from last, so "mary ann
    ''' doe" gives "Mary" and "Ann Doe". A single word is only title-cased and the ByRef parts are
    ''' left unset, and Nothing or blank input returns at once.
    ''' </summary>
    Public Function glob_ConvertToCamelCase(ByRef sName As String, Optional ByRef sLastName As String = "", Optional ByRef sFirstName As String = "") As Boolean
        If sName Is Nothing Then Exit Function
        If sName.Trim = "" Then Exit Function
        '*************************************   This code takes a raw standard Name entry (LastName,FirstName) and returns
        '*************************************   a string that has been converted from lower case or unicode or whatever it might be
        '*************************************   to Camel standard.
        '*************************************   Returns a string as well as First and Last Name Strings
        'step one - see if the name has a comma in it - if not, just Convert the resulting string to Camel and return
        '           if the Name contains a comma, split the string into two, make the Last and First names as well
        '           Convert both First and last name to Camel, and reassemble the two string with a comma in between
        'Set the return name to the original, then modify it
        If sName.Contains(", ") Then
            ' Split with a limit of 2 keeps any further commas inside the first-name part. The ",
            ' " and "," branches do the same work, since both parts are trimmed either way.
            Dim sTmp() As String = sName.Split(New Char() {","c}, 2)
            If sTmp IsNot Nothing Then
                If sTmp.Length >= 2 Then
                    If Not sTmp(0) Is Nothing And Not sTmp(1) Is Nothing Then
                        Dim sFirst As String = ""
                        Dim sLast As String = ""
                        sLast = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmp(0).ToLower.Trim)
                        sFirst = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmp(1).ToLower.Trim)
                        'now we have to deal with the possibility of an apostrophe symbol somewhere in the last name ("O'Nyle")
                        If sLast.Contains("'") Or sLast.Contains("`") Then
                            Dim sTmpLast() As String = Nothing
                            If sLast.Contains("'") Then sTmpLast = sLast.Split("'")
                            If sLast.Contains("`") Then sTmpLast = sLast.Split("`")
                            If sTmpLast IsNot Nothing AndAlso sTmpLast.Length >= 2 Then
                                Dim sTmpLast0, sTmpLast1 As String
                                sTmpLast0 = ""
                                sTmpLast1 = ""
                                sTmpLast0 = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmpLast(0).ToLower.Trim)
                                sTmpLast1 = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmpLast(1).ToLower.Trim)
                                sLast = sTmpLast0 & "'" & sTmpLast1
                            End If
                        End If
                        sName = sFirst & " " & sLast
                        sLastName = sLast
                        sFirstName = sFirst
                    End If
                End If
            End If
        ElseIf sName.Contains(",") Then
            Dim sTmp() As String = sName.Split(New Char() {","c}, 2)
            If sTmp IsNot Nothing Then
                If sTmp.Length >= 2 Then
                    If Not sTmp(0) Is Nothing And Not sTmp(1) Is Nothing Then
                        Dim sFirst As String = ""
                        Dim sLast As String = ""
                        sLast = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmp(0).ToLower.Trim)
                        sFirst = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmp(1).ToLower.Trim)
                        'now we have to deal with the possibility of an apostrophe symbol somewhere in the last name ("O'Nyle")
                        If sLast.Contains("'") Or sLast.Contains("`") Then
                            Dim sTmpLast() As String = Nothing
                            If sLast.Contains("'") Then sTmpLast = sLast.Split("'")
                            If sLast.Contains("`") Then sTmpLast = sLast.Split("`")
                            If sTmpLast IsNot Nothing AndAlso sTmpLast.Length >= 2 Then
                                Dim sTmpLast0, sTmpLast1 As String
                                sTmpLast0 = ""
                                sTmpLast1 = ""
                                sTmpLast0 = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmpLast(0).ToLower.Trim)
                                sTmpLast1 = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmpLast(1).ToLower.Trim)
                                sLast = sTmpLast0 & "'" & sTmpLast1
                            End If
                        End If
                        sName = sFirst & " " & sLast
                        sLastName = sLast
                        sFirstName = sFirst
                    End If
                End If
            End If
        Else
            If sName IsNot Nothing AndAlso sName.Trim <> "" Then
                If sName.Contains(" ") Then
                    Dim sTmp() As String = sName.Split(New Char() {" "c}, 2)
                    If sTmp IsNot Nothing Then
                        If sTmp.Length >= 2 Then
                            If Not sTmp(0) Is Nothing And Not sTmp(1) Is Nothing Then
                                Dim sFirst As String = ""
                                Dim sLast As String = ""
                                sLast = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmp(1).ToLower.Trim)
                                sFirst = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmp(0).ToLower.Trim)
                                'now we have to deal with the possibility of an apostrophe symbol somewhere in the last name ("O'Nyle")
                                If sLast.Contains("'") Or sLast.Contains("`") Then
                                    Dim sTmpLast() As String = Nothing
                                    Dim iIndex As Integer = -1
                                    If sLast.Contains("'") Then sTmpLast = sLast.Split("'")
                                    If sLast.Contains("`") Then sTmpLast = sLast.Split("`")
                                    If sTmpLast IsNot Nothing AndAlso sTmpLast.Length >= 2 Then
                                        Dim sTmpLast0, sTmpLast1 As String
                                        sTmpLast0 = ""
                                        sTmpLast1 = ""
                                        sTmpLast0 = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmpLast(0).ToLower.Trim)
                                        sTmpLast1 = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sTmpLast(1).ToLower.Trim)
                                        sLast = sTmpLast0 & "'" & sTmpLast1
                                    End If
                                End If
                                sName = sFirst & " " & sLast
                                sLastName = sLast
                                sFirstName = sFirst
                            End If
                        End If
                    End If
                Else
                    sName = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sName.ToLower.Trim)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Turns user text into a whole-number string no greater than 32000. Nothing, empty and
    ''' non-numeric text give "0", and a lone "-" is returned unchanged. CInt rounds halves to even,
    ''' so "2.5" gives "2" and "3.5" gives "4". Values above 32000 give "32000" and negative values
    ''' are not limited. A value too large for Int32 makes CInt throw, which gives "0".
    ''' </summary>
    Public Function glob_Clean4INT32(ByVal s As String) As String
        Dim sTmp As String = ""
        If s Is Nothing Then Return "0"
        If String.IsNullOrEmpty(s) Then Return "0"
        If IsNumeric(s) Then
            'could be decimal, integer, or something else, doesnt matter. Convert to INT32
            Dim iTmp As Integer = -255
            Try
                iTmp = CInt(s)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                Else
                End If
                iTmp = 0
            End Try
            If iTmp = 0 Then
                Return "0"
            ElseIf iTmp > 32000 Then
                Return "32000"
            Else
                Return iTmp.ToString
            End If
        Else
            If s = "-" Then
                Return s
            End If
            Return "0"
        End If

    End Function
    ''' <summary>
    ''' Frees hot key sKeyChar from each other button that conflicts with btn by setting its
    ''' HotKeyChar to "NONE". A conflict needs a different slot, the same destination ignoring case,
    ''' the same ShowOnBackgroundLayer, and either the same source type or both being Image/Video.
    ''' sKeyChar is compared with the trimmed, upper-cased stored key, so it must already be upper
    ''' case: "F", not "f".
    ''' </summary>
    Public Sub glob_HotKey_ClearConfict(ByRef btn As clsMediaButton, ByVal sKeyChar As String)
        'This function will check if the same keychar is being used as a hotkey by another button which
        'shares the same Type and VideoDestination. If it does then clear the keychar and keytype from the other button
        'The updated button will save the file so no need to resave the button page.
        'Modify June 14th, 2010: Sub now checks for IMAGE/VIDEO or other singleplay mode. if image or video then
        'Assignment of a hotkey moves the hotkey from one media clip to another so shares the same display layout
        'Modify again on June 29th 2010: Adding in a condition to check that the background/bug are of the same type
        'for Audio and templates, etc.
        For i As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If Not glob_ButtonPage.MediaButtons(i) Is Nothing Then
                If glob_ButtonPage.MediaButtons(i).HotKeyChar.Trim.ToUpper = sKeyChar Then
                    If Not i = btn.ButtonItemNumber Then
                        If Not glob_ButtonPage.MediaButtons(i).VideoDestination Is Nothing Then
                            If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = btn.VideoDestination.Trim.ToUpper Then

                                ' And binds tighter than Or, so this reads as (both are Image or
                                ' Video) Or (same source type).
                                If (glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Image Or glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Video) And (btn.SRC_Type = clsMediaButton.SRCTypes.Image Or btn.SRC_Type = clsMediaButton.SRCTypes.Video) Or glob_ButtonPage.MediaButtons(i).SRC_Type = btn.SRC_Type Then
                                    ' The Then branch is empty: buttons on the other layer keep
                                    ' the key, and only same-layer buttons lose it.
                                    If Not glob_ButtonPage.MediaButtons(i).ShowOnBackgroundLayer = btn.ShowOnBackgroundLayer Then
                                    Else
                                        LOG.AddMSG("HotKey being assigned was being used by another button of the same type, for the same output zone, andon the same layer. Will remove hotkey from existing button.", False)
                                        glob_ButtonPage.MediaButtons(i).HotKeyChar = "NONE"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Values are the video control's layer numbers, Axmvplay25.E3DLayers (0 to 7).
    ''' </summary>
    Public Enum _3DLayers As Short
        CanvasWallpaper = Axmvplay25Lib.Axmvplay25.E3DLayers.CanvasWallpaper
        LIVE = Axmvplay25Lib.Axmvplay25.E3DLayers.LIVE
        BG_ClipLayer = Axmvplay25Lib.Axmvplay25.E3DLayers.BG_ClipLayer
        BG_BugIntro = Axmvplay25Lib.Axmvplay25.E3DLayers.BG_BugIntro
        BG_Bug = Axmvplay25Lib.Axmvplay25.E3DLayers.BG_Bug
        FG_BugIntro = Axmvplay25Lib.Axmvplay25.E3DLayers.FG_BugIntro
        FG_Bug = Axmvplay25Lib.Axmvplay25.E3DLayers.FG_Bug
        FG_ClipLayer = Axmvplay25Lib.Axmvplay25.E3DLayers.FG_ClipLayer
        ' Names the older play control (uc_PlayCntrl) uses for the intro-video and live-window layers.
        FX_IntroVideo = FG_BugIntro
        ''' <summary>
        ''' The aliases share the numbers of the layers they name: FX_IntroVideo equals FG_BugIntro
        ''' and LiveWindow equals LIVE. Converting such a number back to text gives whichever of the
        ''' two names the runtime picks.
        ''' </summary>
        LiveWindow = LIVE
    End Enum
    Public Enum _ResizeOptions As Integer
        ''' <summary>
        ''' The numbers are explicit because ResizeToSurface takes its values from here. The
        ''' deprecated 1 and 2 stay in place, so the later values do not shift.
        ''' </summary>
        _Stretch = 0
        _TileBestFit = 1  'Depricated
        _TileToNumber = 2 'Depricated
        _NoResize = 3  '0x03     'The video/image is not resized in any way
        _ZoomToWidth = 4  '0x04     'The video/image is resized to fit the screen width, preserving the aspect
        _ZoomToHeight = 5  '0x05     'The video/image is resized to fit the screen height, preserving the aspect
        _ZoomAndCrop = 6  '0x06     'The video/image is resized to fit the entire screen, cropping is used to preserve the aspect
        _AutoZoom = 7
        ''' <summary>
        ''' _AutoFit is a second name for 7. XmlIgnore keeps it out of the XML mapping, so the
        ''' serializer writes and reads the value 7 only under the name _AutoZoom.
        ''' </summary>
        <Xml.Serialization.XmlIgnore> _AutoFit = _AutoZoom  'Templates fit the surface, keeping their aspect

    End Enum
End Module
