Imports NAudio.Wave

''' <summary>
''' Writes generated WAV files for the tests.
''' </summary>
Public Module Wav
    ''' <summary>
    ''' A 16-bit file of a sine in every channel.
    ''' </summary>
    Public Function SineFile(ByVal freq As Double, ByVal amplitude As Double, ByVal seconds As Double, Optional ByVal rate As Integer = 44100, Optional ByVal channels As Integer = 2) As String
        Dim fileName As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".wav")
        Using w As New WaveFileWriter(fileName, New WaveFormat(rate, 16, channels))
            For Each x As Double In Sine(freq, amplitude, CInt(seconds * rate), rate)
                For c As Integer = 1 To channels
                    w.WriteSample(CSng(x))
                Next
            Next
        End Using
        Return fileName
    End Function
End Module
