''' <summary>
''' Runs find.net's Main as the program does, with standard input, output and error redirected. One class,
''' so that the tests don't run in parallel.
''' </summary>
Public Class FindNetTests
  Private Const Fruits As String = "apple pie" & vbCrLf & "banana" & vbCr & "red apple" & vbLf & "Apple tart" & vbLf
  ' Where stubs/asound.conf, named by ALSA_CONFIG_PATH, puts what is played.
  Private Const SoundCardFile As String = "/tmp/find.net-sound.raw"
  Private errorOutput As IO.StringWriter

  ''' <summary>
  ''' Console is process-wide, so Run swaps in fresh readers and writers and restores the saved ones
  ''' in Finally. Later tests and the runner get their own streams back even if Main throws.
  ''' </summary>
  Private Function Run(input As String, ParamArray args() As String) As String
    Dim output As New IO.StringWriter
    Dim savedIn As IO.TextReader = Console.In, savedOut As IO.TextWriter = Console.Out, savedError As IO.TextWriter = Console.Error
    ' A new writer on each call keeps error text from earlier runs out of the assertions that read
    ' errorOutput after Run returns.
    errorOutput = New IO.StringWriter
    Console.SetIn(New IO.StringReader(input))
    Console.SetOut(output)
    Console.SetError(errorOutput)
    Try
      find.net.Module1.Main(args)
    Finally
      Console.SetIn(savedIn)
      Console.SetOut(savedOut)
      Console.SetError(savedError)
    End Try
    Return output.ToString
  End Function

  Private Shared Function FruitsFile() As String
    Dim inputFile As String = IO.Path.GetTempFileName
    IO.File.WriteAllText(inputFile, Fruits)
    Return inputFile
  End Function

  ''' <summary>
  ''' Expected output is written with Environment.NewLine after every line, including the last. This
  ''' holds whatever break the input line had.
  ''' </summary>
  Private Shared Function Lines(ParamArray printed() As String) As String
    Return String.Join(Environment.NewLine, printed) & Environment.NewLine
  End Function

  <Fact>
  Public Sub PrintsTheLinesThatContainThePattern()
    ' Fruits mixes CRLF, CR and LF breaks. The match is case-sensitive, so "Apple tart" is left
    ' out. The second call adds "apple crumble" with no trailing break and still expects it
    ' printed.
    Assert.Equal(Lines("apple pie", "red apple"), Run(Fruits, "apple"))
    Assert.Equal(Lines("apple pie", "red apple", "apple crumble"), Run(Fruits & "apple crumble", "apple"))
  End Sub

  <Fact>
  Public Sub InvertedPrintsTheLinesThatDoNotMatch()
    Assert.Equal(Lines("banana", "Apple tart"), Run(Fruits, "apple", "/V"))
  End Sub

  <Fact>
  Public Sub IgnoreCaseMatchesAnyCase()
    Assert.Equal(Lines("apple pie", "red apple", "Apple tart"), Run(Fruits, "APPLE", "/I"))
  End Sub

  <Fact>
  Public Sub CountPrintsOnlyTheNumberOfHits()
    ' All four lines contain a lowercase "a", including "Apple tart" through "tart", so the count
    ' is 4.
    Assert.Equal(Lines("hit count : 4"), Run(Fruits, "a", "/C"))
  End Sub

  <Fact>
  Public Sub LineNumbersCountCrLfCrAndLfAsOneBreakEach()
    Assert.Equal(Lines("1 : apple pie", "3 : red apple"), Run(Fruits, "apple", "/N"))
  End Sub

  <Fact>
  Public Sub RegularExpressionPattern()
    ' "^\w+ a" needs one word and then " a". Only "red a" fits, since "apple p" and "Apple t" do
    ' not. /I adds no hit because the mismatch is on the second word, not on case.
    Assert.Equal(Lines("red apple"), Run(Fruits, "^\w+ a", "/R"))
    Assert.Equal(Lines("red apple"), Run(Fruits, "^\w+ a", "/R", "/I"))
  End Sub

  <Fact>
  Public Sub UserDefinedJScriptFunctionDecidesTheHits()
    Dim scriptFile As String = IO.Path.GetTempFileName
    IO.File.WriteAllText(scriptFile,
      "function UserDefine() {" & vbLf &
      "  findObj.ansBool = findObj.TargetStr.indexOf(findObj.SearchStr) >= 0 && findObj.Line > 1;" & vbLf &
      "  if (findObj.ansBool) findObj.ConsoleWriteLine('line ' + findObj.Line + ' after ' + findObj.Count);" & vbLf &
      "}")
    Assert.Equal(Lines("line 3 after 0", "red apple", "line 4 after 1", "Apple tart"),
                 Run(Fruits, "p", "/U", "-ScriptLanguage", "JScript", "-ScriptFile", scriptFile, "-ScriptFile_CharSet", "utf-8"))
  End Sub

  <Fact>
  Public Sub InputFileIsReadAsShiftJisByDefault()
    Dim inputFile As String = IO.Path.GetTempFileName
    IO.File.WriteAllText(inputFile, "りんご" & vbLf & "みかん" & vbLf, Text.Encoding.GetEncoding("Shift_JIS"))
    ' Standard input is empty and no charset is given. The file written in Shift_JIS must still
    ' decode to "みかん".
    Assert.Equal(Lines("みかん"), Run("", "かん", "-InputFile", inputFile))
  End Sub

  <Fact>
  Public Sub FileNameIsPrintedOnceBeforeTheFirstHit()
    Dim inputFile As String = FruitsFile()
    ' The expected name line ends in CRLF and then Lines adds its own newline.
    Assert.Equal(Lines("FileName: " & inputFile & vbCrLf, "apple pie", "red apple"),
                 Run("", "apple", "-InputFile", inputFile, "-DisplayFileName"))
  End Sub

  <Fact>
  Public Sub ProgramStartsOnTheFileInItsWorkingFolder()
    Dim inputFile As String = FruitsFile(), workFolder As String = inputFile & ".dir"
    IO.Directory.CreateDirectory(workFolder)
    Run("", "apple", "-InputFile", inputFile, "-Program", "/bin/cp", "-ProgramArgs", "%s copy.txt", "-ProgramTempDir", workFolder)
    Dim copied As String = IO.Path.Combine(workFolder, "copy.txt")
    ' The copy may finish after Run returns, so this polls up to 100 times at 100 ms, about ten
    ' seconds.
    For wait As Integer = 1 To 100
      If IO.File.Exists(copied) AndAlso IO.File.ReadAllText(copied) = Fruits Then Exit For
      Threading.Thread.Sleep(100)
    Next
    Assert.Equal(Fruits, IO.File.ReadAllText(copied))
  End Sub

  <Fact>
  Public Sub MissingProgramIsDropped()
    Dim inputFile As String = FruitsFile()
    Assert.Equal(Lines("apple pie", "red apple"), Run("", "apple", "-InputFile", inputFile, "-Program", "/no/such/program"))
  End Sub

  <Fact>
  Public Sub LinesAfterAndBeforeEachHit()
    Assert.Equal(Lines("apple pie", "banana", "red apple", "Apple tart", "fig", "pear", "apple pie"),
                 Run(Fruits & "fig" & vbLf & "plum" & vbLf & "fig" & vbLf & "pear" & vbLf & "apple pie" & vbLf,
                     "apple", "-AfterLine", "1", "-BeforeLine", "2"))
  End Sub

  <Fact>
  Public Sub UnparsableAfterLineIsIgnored()
    Assert.Equal(Lines("apple pie", "red apple"), Run(Fruits, "apple", "-AfterLine", "one"))
  End Sub

  <Fact>
  Public Sub DisplayNoHitPrintsEveryLine()
    Assert.Equal(Lines("apple pie", "banana", "red apple", "Apple tart"), Run(Fruits, "apple", "-DisplayNoHit"))
  End Sub

  <Fact>
  Public Sub SoundPlaysAtEachHit()
    Dim wavFile As String = IO.Path.GetTempFileName
    ' One second of silence, 8000 frames of 16-bit mono.
    Using wav As New IO.BinaryWriter(IO.File.Create(wavFile))
      wav.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
      ' The RIFF size is the 36 header bytes after this field plus 16000 data bytes. The byte rate
      ' 16000 is 8000 Hz times 2 bytes per frame.
      wav.Write(36 + 16000)
      wav.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
      wav.Write(16)
      wav.Write(CShort(1))
      wav.Write(CShort(1))
      wav.Write(8000)
      wav.Write(16000)
      wav.Write(CShort(2))
      wav.Write(CShort(16))
      wav.Write(Text.Encoding.ASCII.GetBytes("data"))
      wav.Write(16000)
      wav.Write(New Byte(15999) {})
    End Using
    ' Deleting first means a non-empty file proves this run played something.
    IO.File.Delete(SoundCardFile)
    Assert.Equal(Lines("apple pie", "red apple"), Run(Fruits, "apple", "-SoundHitFile", wavFile))
    Assert.True(0 < New IO.FileInfo(SoundCardFile).Length)
  End Sub

  <Fact>
  Public Sub MessageIsSpokenAtEachHit()
    IO.File.Delete(SoundCardFile)
    Assert.Equal(Lines("apple pie", "red apple"), Run(Fruits, "apple", "-SpeakHitMessage", "found it"))
    Assert.True(0 < New IO.FileInfo(SoundCardFile).Length)
  End Sub

  <Fact>
  Public Sub VersionAndSettingsArePrintedBeforeTheSearch()
    Dim output As String = Run(Fruits, "apple", "/VV", "/N")
    Assert.StartsWith(Lines("検索文字列 :「apple」: (単純検索)", "入力元 : 標準入力", "/V(not) : マッチしたものを表示", "/N : 行数も表示"), output)
    Assert.EndsWith(Lines("1 : apple pie", "3 : red apple"), output)
    Assert.Contains(" version 1.0.0.0", errorOutput.ToString)
  End Sub

  <Fact>
  Public Sub WithNoArgumentsUsageListsTheVoices()
    Assert.Equal("", Run(Fruits))
    Assert.Contains("usage: ", errorOutput.ToString)
    ' Each voice is listed as its name with its culture in parentheses, after two tabs and ending
    ' in CRLF.
    Assert.Contains(vbTab & vbTab & "en-gb(en-GB)" & vbCrLf, errorOutput.ToString)
  End Sub
End Class
