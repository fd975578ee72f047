' Feeds every added sound path into a reverberation mixer and some also into a direct mixer, then
' on connection sums a stereo reverberator fed by the first and an amplifier fed by the second
' into an output mixer registered with the global player. The reverberator properties must hold an
' RT spectrum before connecting. Assigning new properties to a connected room reruns
' ConnectPlayer, stopping and restarting playback around it if it was playing. The room also
' estimates the level increase due to reverberation from RT, volume and surface area for spectrum
' display.
Imports System.Xml.Serialization
Imports GALVENIA.Spectrum

<Serializable()> _
Public Class Room

    Private _mixRevIn As New Mixer                  ' Mixer mixing sources to be passed to reverberator
    Private _mixDirectIn As New Mixer               ' Mixer holding sources to be passed directly (and not reverberated)
    Private _rev As StereoReverberator              ' Reverberator object
    Private _amp As New Amplifier(0.0F)             ' Amplifier for direct sources
    Private _mixOut As Mixer                        ' Output mixer - adding reverb and direct sources
    Private _rp As New ReverberatorProps            ' Properties needed to specify the reverberator
    Private _isConnected As Boolean = False         ' True if the room is connected to the player
    Private _paths As New SoundPaths                ' All sound paths entering room
    Private _dirty As Boolean                       ' "Dirty" flag to prevent endless change loops

    Public Sub New()
    End Sub

    Public Sub ConnectPlayer()

        If _rp.RT Is Nothing Then
            MessageBox.ShowBox( _
                 "Reverberation time must be set before connecting a room to a player", _
                 MessageBoxButtons.OK)
            Exit Sub
        End If

        ' With no senders on either mixer the method returns before building anything, so
        ' _isConnected stays False.
        If _mixRevIn.SendersCount = 0 And _mixDirectIn.SendersCount = 0 Then Exit Sub
        ' The reverberator is built from the current properties at the sample rate of the reverb
        ' input mixer.
        _rev = New StereoReverberator(_rp, _mixRevIn.Rate)
        _rev.AddSender(_mixRevIn)
        _amp.AddSender(_mixDirectIn)
        _mixOut = New Mixer
        _mixOut.AddSender(_rev)
        _mixOut.AddSender(_amp)
        Audio.Player.AddSender(_mixOut)
        _isConnected = True

    End Sub

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return _isConnected
        End Get
    End Property

    Public Property Properties As ReverberatorProps
        Get
            Return _rp
        End Get
        Set(Value As ReverberatorProps)
            _rp = Value
            ' An unconnected room only stores the new properties; they take effect at the next
            ' ConnectPlayer.
            If _isConnected Then
                If Audio.Player.Playing Then
                    Audio.Player.Stop()
                    ConnectPlayer()
                    Audio.Player.Play()
                Else
                    ConnectPlayer()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Reverberator As Mixer
        Get
            Return _mixRevIn
        End Get
    End Property

    Public ReadOnly Property Direct As Mixer
        Get
            Return _mixDirectIn
        End Get
    End Property

    Public Sub AddPath(Path As SoundPath)

        _paths.Add(Path)
        ' Every path feeds the reverberator; it also feeds the direct mixer only when its outputs
        ' report more than one receiver.
        _mixRevIn.AddSender(Path.Outputs)
        If Path.Outputs.ReceiverCount() > 1 Then _mixDirectIn.AddSender(Path.Outputs)

    End Sub

    Public Sub RemovePath(Path As SoundPath)
        _paths.Remove(Path)
        _mixRevIn.RemoveSender(Path.Outputs)
        ' Removal is attempted on both mixers whether or not the path was added to the direct one.
        _mixDirectIn.RemoveSender(Path.Outputs)
    End Sub

    Public Sub ClearBuffers()
        _mixRevIn.ClearBuffers()
        _mixDirectIn.ClearBuffers()
        ' _rev and _mixOut are created only by a ConnectPlayer call that gets past its early
        ' exits, so this needs such a call first.
        _rev.ClearBuffers()
        _amp.ClearBuffers()
        _mixOut.ClearBuffers()
    End Sub

    Public ReadOnly Property SpectrumOut As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _paths.SpecOut(True)
        End Get
    End Property

    ' Return the reverb spectrum for a given base spectrum
    Public ReadOnly Property ReverbSpec(BaseSpec As GALVENIA.Spectrum.CPBSpectrum) As GALVENIA.Spectrum.CPBSpectrum
        Get
            Dim rt As CPBSpectrum = _rp.RT
            Dim freqs() As Single = BaseSpec.Frequencies
            Dim result As New CPBSpectrum(BaseSpec.Bandwidth, freqs(0), freqs(freqs.Length - 1))
            Dim i As Integer
            Dim sv As SpecValue
            For i = 0 To freqs.Length - 1
                sv = _rp.RT.LevelAt(freqs(i))
                ' Bands where RT is not defined are left unset in the result.
                If sv.Status = SpecStatus.Status_OK Then
                    result.SetLevel(ReverbIncrease(sv.Level), freqs(i))
                End If
            Next
            Return result
        End Get
    End Property

    ' Return the increase in level due to reverberation
    Function ReverbIncrease(RT As Single) As Single

        ' tau = exp(-0.161·V/(RT·S)); with V = 100, S = 100 and RT = 0.161 the exponent is -1, tau
        ' ≈ 0.368 and the result is 10·log10(0.368/0.632) ≈ -2.35 dB.
        Dim tau As Single = Math.Exp(-(0.161 * _rp.Volume / (RT * _rp.SurfaceArea)))
        Return 10 * Math.Log10(tau / (1 - tau))

    End Function

    ' Return the increase in level due to reverberation
    Function ReverbIncreaseAtFreq(f As Single) As Single

        Dim RTAtFreq As SpecValue = _rp.RT.LevelAt(f)

        ' A frequency where RT is not defined contributes no increase (0 dB).
        If RTAtFreq.Status <> SpecStatus.Status_OK Then Return 0.0F

        Return ReverbIncrease(RTAtFreq.Level)

    End Function

    Public Function LevelText() As String

        Dim sp As CPBSpectrum = SpectrumOut
        ' No spectrum gives empty text rather than a level string.
        If sp Is Nothing Then Return ""
        Return "LAeq " & Format(sp.Awt.Level, "#.0") & " dBA"

    End Function

    ''' <summary>
    ''' Kept out of XML serialization so the flag is not saved with the room.
    ''' </summary>
    <XmlIgnoreAttribute()> _
    Public Property Dirty As Boolean
        Get
            Return _dirty
        End Get
        Set(value As Boolean)
            _dirty = value
        End Set
    End Property

End Class
