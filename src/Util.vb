''' <summary>
''' Small helpers shared by the whole program: setting paths, clamps, settings-file readers,
''' level conversions, time display and XML (de)serialization.
''' </summary>
Module Util

    ''' <summary>
    ''' Expands the tokens that My.Settings paths hold: {CommonApplicationData} becomes the common
    ''' application data folder and {AppExe} the folder of the program.
    ''' </summary>
    Public Function UTIL_GetAbsolutePath(ByVal wPath As String) As String
        wPath = Replace(wPath, "{CommonApplicationData}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), , , CompareMethod.Text)
        wPath = Replace(wPath, "{AppExe}", Application.StartupPath, , , CompareMethod.Text)
        Return wPath
    End Function

    ''' <summary>
    ''' Clamps a value to Min..Max.
    ''' </summary>
    Public Function UTIL_FixValue(ByVal Value As Double, ByVal Min As Double, ByVal Max As Double) As Double
        If Value < Min Then Return Min
        If Value > Max Then Return Max
        Return Value
    End Function

    ''' <summary>
    ''' Clamps a whole number to Min..Max.
    ''' </summary>
    Public Function UTIL_FixBound(ByVal Value As Integer, ByVal Min As Integer, ByVal Max As Integer) As Integer
        If Value < Min Then Return Min
        If Value > Max Then Return Max
        Return Value
    End Function

    ''' <summary>
    ''' Reads the text of the reader's current element as a number; text that is no number gives 0.
    ''' </summary>
    Public Function ReadFloat(ByVal xmlObj As Xml.XmlTextReader) As Double
        Dim wText As String = xmlObj.ReadString()
        If IsNumeric(wText) Then Return CDbl(wText)
        Return 0
    End Function

    ''' <summary>
    ''' Reads the text of the reader's current element as True or False; other text gives False.
    ''' </summary>
    Public Function ReadBoolean(ByVal xmlObj As Xml.XmlTextReader) As Boolean
        Dim wText As String = Trim(xmlObj.ReadString())
        Dim wResult As Boolean
        If Boolean.TryParse(wText, wResult) Then Return wResult
        Return IsNumeric(wText) AndAlso CDbl(wText) <> 0
    End Function

    ''' <summary>
    ''' 0 dB gives 1, +6 dB about 2 and -6 dB about 0.5.
    ''' </summary>
    Public Function Get_Factor_from_dB(ByVal dB As Double) As Double
        Return 10 ^ (dB / 20)
    End Function

    ''' <summary>
    ''' The level in dB below full scale (32768) of the mean of two 16-bit RMS values: 0 at full
    ''' scale, -96 for silence.
    ''' </summary>
    Public Function Get_dB_From_int16RMS(ByVal rmsL As Double, ByVal rmsR As Double) As Double
        Dim wRMS As Double = (rmsL + rmsR) / 2
        If wRMS < 1 Then Return -96
        Return UTIL_FixValue(20 * Math.Log10(wRMS / 32768), -96, 0)
    End Function

    ''' <summary>
    ''' Seconds as minutes:seconds, e.g. 75.4 gives "01:15".
    ''' </summary>
    Public Function UTIL_GetTimeDisplay(ByVal Seconds As Double) As String
        Dim wSeconds As Integer = CInt(Int(UTIL_FixValue(Seconds, 0, Integer.MaxValue)))
        Return Format(wSeconds \ 60, "00") & ":" & Format(wSeconds Mod 60, "00")
    End Function

    ''' <summary>
    ''' Length in seconds of an audio file, 0 when it can't be opened.
    ''' </summary>
    Public Function UTIL_GetAudioFileLength(ByVal FilePath As String) As Double
        Dim wHandle As Integer = BASSMain.BASS_StreamCreateFileEX(0, FilePath, 0, 0, BASS_STREAM_DECODE)
        If wHandle = 0 Then Return 0
        UTIL_GetAudioFileLength = BASSMain.BASS_ChannelBytes2Seconds(wHandle, BASSMain.BASS_ChannelGetLength(wHandle, BASS_POS_BYTE))
        BASSMain.BASS_StreamFree(wHandle)
    End Function

    ''' <summary>
    ''' Waits the given milliseconds while the window keeps handling its messages.
    ''' </summary>
    Public Sub Wait(ByVal Milliseconds As Integer)
        Dim wUntil As Date = Now.AddMilliseconds(Milliseconds)
        Do While Now < wUntil
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Function FileExists(ByVal FilePath As String) As Boolean
        Return IO.File.Exists(FilePath)
    End Function

    Public Function SerializeOBJ_ToFile(ByVal FilePath As String, ByVal Obj As Object) As Boolean
        Try
            Using wStream As New IO.FileStream(FilePath, IO.FileMode.Create)
                Dim wSerializer As New Xml.Serialization.XmlSerializer(Obj.GetType)
                wSerializer.Serialize(wStream, Obj)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the file into a new object of Obj's type and hands it back in Obj; on failure Obj is
    ''' left as it was and the result is False.
    ''' </summary>
    Public Function DeSerializeOBJ_FromFile(ByVal FilePath As String, ByRef Obj As Object) As Boolean
        Try
            Using wStream As New IO.FileStream(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim wSerializer As New Xml.Serialization.XmlSerializer(Obj.GetType)
                Obj = wSerializer.Deserialize(wStream)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module

''' <summary>
''' Lists the files of a folder and all its subfolders that match a pattern. Folders that can't be
''' read are skipped.
''' </summary>
Public Class Util_GetFilesClass
    Public FilesResult As New List(Of String)

    Public Sub GetFiles(ByVal Folder As String, ByVal Pattern As String)
        FilesResult = New List(Of String)
        AddFiles(Folder, Pattern)
    End Sub

    Private Sub AddFiles(ByVal Folder As String, ByVal Pattern As String)
        Try
            FilesResult.AddRange(IO.Directory.GetFiles(Folder, Pattern))
            For Each SubFolder As String In IO.Directory.GetDirectories(Folder)
                AddFiles(SubFolder, Pattern)
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Hands messages from a worker thread to a timer on the UI thread. MustRead messages are queued
''' and each is read once, in order; a Normal message only keeps the latest and is read once. A
''' MustRead message is always read before a Normal one.
''' </summary>
Public Class Util_ThreadMessage
    Public Enum MessageTypeEnum
        Normal
        MustRead
    End Enum

    Private MustReadQueue As New Queue(Of String)
    Private NormalMessage As String = ""
    Private LockOBJ As New Object

    Public Sub SetMessage(ByVal Message As String, ByVal MessageType As MessageTypeEnum)
        SyncLock LockOBJ
            If MessageType = MessageTypeEnum.MustRead Then
                MustReadQueue.Enqueue(Message)
            Else
                NormalMessage = Message
            End If
        End SyncLock
    End Sub

    Public Function GetMessage() As String
        SyncLock LockOBJ
            If MustReadQueue.Count > 0 Then Return MustReadQueue.Dequeue()
            GetMessage = NormalMessage
            NormalMessage = ""
        End SyncLock
    End Function
End Class

''' <summary>
''' Sorts list view items by the text of one column, numbers by value, without regard to case.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Public SortColumn As Integer = 0
    Public Order As SortOrder = SortOrder.None

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If Order = SortOrder.None Then Return 0
        Dim xText As String = ColumnText(x)
        Dim yText As String = ColumnText(y)
        Dim wResult As Integer
        If IsNumeric(xText) And IsNumeric(yText) Then
            wResult = CDbl(xText).CompareTo(CDbl(yText))
        Else
            wResult = String.Compare(xText, yText, StringComparison.CurrentCultureIgnoreCase)
        End If
        If Order = SortOrder.Descending Then wResult = -wResult
        Return wResult
    End Function

    Private Function ColumnText(ByVal Item As ListViewItem) As String
        If SortColumn < Item.SubItems.Count Then Return Item.SubItems(SortColumn).Text
        Return ""
    End Function
End Class

''' <summary>
''' Keeps the widths of a list view's columns in a settings file, one Column element each.
''' </summary>
Public Class util_ListViewColumn_ReaderWriter
    Public wList As ListView

    Public Sub SaveToFile(ByVal xmlObj As Xml.XmlTextWriter)
        For i As Integer = 0 To wList.Columns.Count - 1
            xmlObj.WriteStartElement("Column")
            xmlObj.WriteAttributeString("Index", i)
            xmlObj.WriteString(wList.Columns(i).Width)
            xmlObj.WriteEndElement()
        Next
    End Sub

    Public Sub LoadFromFile(ByVal xmlObj As Xml.XmlTextReader, ByVal EndElementString As String)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element AndAlso LCase(xmlObj.Name) = "column" Then
                Dim wIndex As Integer = Val(xmlObj.GetAttribute("Index"))
                Dim wWidth As Integer = ReadFloat(xmlObj)
                If wIndex >= 0 And wIndex < wList.Columns.Count And wWidth > 0 Then wList.Columns(wIndex).Width = wWidth
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement AndAlso LCase(xmlObj.Name) = LCase(EndElementString) Then
                Exit While
            End If
        End While
    End Sub
End Class

''' <summary>
''' Copies files and remembers their sources, so that the sources are deleted only once every copy
''' has succeeded.
''' </summary>
Public Class util_SafeFileMoveClass
    Private SourceFiles As New List(Of String)

    Public Function CopyFile(ByVal SourceFile As String, ByVal DestFile As String) As Boolean
        Try
            If LCase(IO.Path.GetFullPath(SourceFile)) <> LCase(IO.Path.GetFullPath(DestFile)) Then
                IO.File.Copy(SourceFile, DestFile, True)
                SourceFiles.Add(SourceFile)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub DeleteSourceFiles()
        For Each wFile As String In SourceFiles
            Try
                IO.File.Delete(wFile)
            Catch ex As Exception
            End Try
        Next
        SourceFiles.Clear()
    End Sub
End Class
