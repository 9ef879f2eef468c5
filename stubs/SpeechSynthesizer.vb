' Stand-in for System.Speech.Synthesis, which Mono lacks: it speaks through Debian's espeak-ng.
Namespace System.Speech.Synthesis
  Public Class SpeechSynthesizer
    Private myVoiceName As String
    Private myOutput As IO.Stream

    ''' <summary>
    ''' Handed to espeak-ng as its amplitude (-a).
    ''' </summary>
    Public Property Volume As Integer = 100

    ''' <summary>
    ''' The voices of "espeak-ng --voices=en", leaving out mbrola voices, variants and language tags that
    ''' CultureInfo does not know; each Name is a language tag that "espeak-ng -v" takes.
    ''' </summary>
    Public Function GetInstalledVoices() As ObjectModel.ReadOnlyCollection(Of InstalledVoice)
      Dim voices As New Collections.Generic.List(Of InstalledVoice)
      ' Columns: Pty Language Age/Gender VoiceName File Other-Languages; the first line is the header.
      For Each voiceLine As String In RunEspeak("--voices=en", "").Split(ControlChars.Lf).Skip(1)
        Dim columns() As String = voiceLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If 5 <= columns.Length AndAlso Not columns(4).StartsWith("mb/") AndAlso columns(1) <> "variant" Then
          Try
            voices.Add(New InstalledVoice(New VoiceInfo(columns(1), New Globalization.CultureInfo(columns(1)))))
          Catch ex As Globalization.CultureNotFoundException
            'not a culture: left out
          End Try
        End If
      Next
      Return voices.AsReadOnly
    End Function

    Public Sub SelectVoice(name As String)
      myVoiceName = name
    End Sub

    Public Sub SetOutputToWaveStream(audioDestination As IO.Stream)
      myOutput = audioDestination
    End Sub

    ''' <summary>
    ''' espeak-ng writes the WAV to a file (that of --stdout carries no real length), whose bytes go to the
    ''' output stream.
    ''' </summary>
    Public Sub Speak(textToSpeak As String)
      Dim wavFile As String = IO.Path.GetTempFileName
      Try
        Dim voiceOption As String = If(myVoiceName Is Nothing, "", "-v " & myVoiceName & " ")
        RunEspeak(voiceOption & "-a " & Volume & " -w """ & wavFile & """ --stdin", textToSpeak)
        Dim wavBytes() As Byte = IO.File.ReadAllBytes(wavFile)
        myOutput.Write(wavBytes, 0, wavBytes.Length)
      Finally
        IO.File.Delete(wavFile)
      End Try
    End Sub

    ''' <summary>
    ''' Runs espeak-ng with the text on its standard input and returns what it prints.
    ''' </summary>
    Private Shared Function RunEspeak(arguments As String, input As String) As String
      Dim startInfo As New Diagnostics.ProcessStartInfo("espeak-ng", arguments) With {
        .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
      Using espeak As Diagnostics.Process = Diagnostics.Process.Start(startInfo)
        espeak.StandardInput.Write(input)
        espeak.StandardInput.Close()
        Dim output As String = espeak.StandardOutput.ReadToEnd
        espeak.WaitForExit()
        Return output
      End Using
    End Function
  End Class

  Public Class InstalledVoice
    Public ReadOnly Property VoiceInfo As VoiceInfo

    Friend Sub New(voice As VoiceInfo)
      VoiceInfo = voice
    End Sub
  End Class

  Public Class VoiceInfo
    Public ReadOnly Property Name As String
    Public ReadOnly Property Culture As Globalization.CultureInfo

    Friend Sub New(voiceName As String, voiceCulture As Globalization.CultureInfo)
      Name = voiceName
      Culture = voiceCulture
    End Sub
  End Class
End Namespace
