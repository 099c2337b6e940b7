Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared test helpers: a fresh temporary folder and WAV files of known content.
''' </summary>
Module TestEnv
    Public Function NewTempDir() As String
        Dim wDir As String = Path.Combine(Path.GetTempPath(), "jamapp-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(wDir)
        Return wDir
    End Function

    ''' <summary>
    ''' Writes 16-bit stereo 44100 Hz PCM: left and right each a sine of the given frequency and
    ''' amplitude (0 for silence on that side).
    ''' </summary>
    Public Sub MakeWav(ByVal FilePath As String, ByVal Seconds As Double, ByVal Freq As Double, Optional ByVal AmpLeft As Integer = 10000, Optional ByVal AmpRight As Integer = 10000)
        Dim Frames As Integer = CInt(Seconds * 44100)
        Using w As New BinaryWriter(File.Create(FilePath))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + Frames * 4)
            w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(2))
            w.Write(44100) : w.Write(44100 * 4) : w.Write(CShort(4)) : w.Write(CShort(16))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(Frames * 4)
            For i As Integer = 0 To Frames - 1
                Dim s As Double = Math.Sin(2 * Math.PI * Freq * i / 44100)
                w.Write(CShort(s * AmpLeft)) : w.Write(CShort(s * AmpRight))
            Next
        End Using
    End Sub
End Module
