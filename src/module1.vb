' A grep-like line filter: the first argument is the search text, the rest are options, and input
' comes from a file or standard input. Input is read one character at a time and split into lines.
' Each line is tested by substring, regular expression, or a user-defined script function. A line
' is printed when its hit result equals displayGyou, with optional line numbers, before/after
' context lines or just a final count. Hits can also play a sound, print the file name once and
' start an external program once. Script mode shares one myObjClass instance with the script
' engine as findObj: Main writes its inputs before each run and reads ansBool back.
Option Strict On

Imports System.IO

Imports System.Media

Imports System.Text.RegularExpressions


Module Module1

  Sub Main(ByVal args() As String)
    Dim sr As TextReader
    Dim str As String

    Dim myRegObj As System.Text.RegularExpressions.Match
    Dim myRegexObj As System.Text.RegularExpressions.Regex = Nothing
    Dim SearchStr As String
    Dim SearchMode As Integer
    Dim iIgnoreCase As Boolean
    Dim CommandLineArgs() As String = Environment.GetCommandLineArgs()
    Dim lineNumber As ULong
    Dim tempStr As String
    Dim cnt As ULong
    Dim chrValue As Integer
    Dim backChar As Integer
    Dim ScriptFileCharset As String = "Shift_JIS"
    Dim InputFileCharset As String = "Shift_JIS"
    Dim ScriptLanguage As String = "VBScript"
    Dim iUserDefineFunctionName As String = "UserDefine"
    Dim InputFile As String = ""
    Dim DisplayFileName As Boolean = False
    Dim Program As String = ""
    Dim ProgramArgs As String = ""
    Dim ProgramTempDir As String = ""
    ' The default script path is the running program's path plus ".script". It is used by /U
    ' unless -ScriptFile is given, and it is shown in the usage text.
    Dim ScriptFileName As String = CommandLineArgs(0) & ".script"
    Dim mySC As MSScriptControl.ScriptControl = Nothing
    Dim myObj As myObjClass = Nothing
    Dim ScriptFileStr As String
    Dim tempSR As StreamReader
    Dim displayGyou As Boolean = True
    Dim displayCount As Boolean = False
    Dim DisplayIsGyoHAppend As Boolean = False
    Dim DisplayNohit As Boolean = False 'ヒットしなくても表示する時のTrue(但しCountがTrueなときは意味無し)
    Dim backgyou As Long 'あと何行表示するか
    Dim displayBeforeLine As Long 'ヒット行より前@
    Dim displayAfterLine As Long 'ヒット行より後@
    Dim displayBefore() As String 'ヒット行より前の文字列を保存する
    Dim MemoryWavStream As New MemoryStream
    Dim SoundFileName As String = ""
    Dim SoundPlayerObject As SoundPlayer = Nothing
    Dim SpeakMessage As String = ""
    Dim SpeakMessageOnlyEnglish As Boolean = True
    Dim SpeakSynth As System.Speech.Synthesis.SpeechSynthesizer
    Dim SpeakVoice As System.Speech.Synthesis.InstalledVoice
    Dim SpeakVoiceList As System.Collections.Generic.ICollection(Of System.Speech.Synthesis.InstalledVoice)
    Dim VoiceListStr As String = ""
    Dim print_version As Boolean = False

    lineNumber = 0
    backgyou = 0
    displayBeforeLine = 0
    displayAfterLine = 0
    displayBefore = Nothing

    '音声初期化
    SpeakSynth = New System.Speech.Synthesis.SpeechSynthesizer
    SpeakVoice = Nothing
    ' The first installed voice is selected at full volume. With more than one voice, the usage
    ' text drops its English-only note. VoiceListStr collects each voice name and culture for the
    ' usage output. With no voices, the synthesizer is left unconfigured.
    SpeakVoiceList = SpeakSynth.GetInstalledVoices
    If 0 < SpeakVoiceList.Count Then
      If 1 < SpeakVoiceList.Count Then
        SpeakMessageOnlyEnglish = False
      End If
      Dim iCount As Integer = 0
      For Each itmVoice As System.Speech.Synthesis.InstalledVoice In SpeakVoiceList
        If iCount = 0 Then
          SpeakVoice = itmVoice
        End If
        VoiceListStr &= vbTab & vbTab & itmVoice.VoiceInfo.Name & "(" & itmVoice.VoiceInfo.Culture.ToString & ")" & vbCrLf
        iCount += 1
      Next
      SpeakSynth.SelectVoice(SpeakVoice.VoiceInfo.Name)
      SpeakSynth.Volume = 100
    End If

    Dim x As Integer = args.Length
    If 0 < x Then
      SearchStr = args(0)
      Dim i As Integer = 1
      ' Options match in either / or - form, case-insensitively. Options that take a value need a
      ' following argument and skip past it; unrecognised arguments are ignored. /C,
      ' /DisplayNoHit, -AfterLine and -BeforeLine reset one another, so the last one given wins:
      ' "-AfterLine 2 /C" only counts, while "/C -AfterLine 2" prints two lines after each hit.
      Do While i < x
        If UCase(args(i)) = "/V" Or UCase(args(i)) = "-V" Then
          displayGyou = False
        ElseIf UCase(args(i)) = "/I" Or UCase(args(i)) = "-I" Then
          iIgnoreCase = True
          ' The pattern is uppercased here and each line just before matching; /R takes the pattern as
          ' given, with IgnoreCase. The script still gets the line as read.
          SearchStr = UCase(SearchStr)
        ElseIf UCase(args(i)) = "/C" Or UCase(args(i)) = "-C" Then
          displayCount = True
          DisplayNohit = False
          displayBeforeLine = 0
          displayAfterLine = 0
        ElseIf UCase(args(i)) = "/N" Or UCase(args(i)) = "-N" Then
          DisplayIsGyoHAppend = True
          DisplayNohit = False
        ElseIf UCase(args(i)) = "/R" Or UCase(args(i)) = "-R" Then
          SearchMode = 1
        ElseIf UCase(args(i)) = "/U" Or UCase(args(i)) = "-U" Then
          SearchMode = 2
        ElseIf UCase(args(i)) = "/VV" Or UCase(args(i)) = "-VV" Then
          print_version = True
        ElseIf UCase(args(i)) = "/DISPLAYNOHIT" Or UCase(args(i)) = "-DISPLAYNOHIT" Then
          DisplayNohit = True
          displayCount = False
          displayBeforeLine = 0
          displayAfterLine = 0
        ElseIf UCase(args(i)) = "/DISPLAYFILENAME" Or UCase(args(i)) = "-DISPLAYFILENAME" Then
          DisplayFileName = True
        ElseIf (UCase(args(i)) = "/SOUNDHITFILE" Or UCase(args(i)) = "-SOUNDHITFILE") And i < x - 1 Then
          ' Whichever of -SoundHitFile and -SpeakHitMessage succeeds first supplies the player,
          ' because both are skipped once SoundPlayerObject is set. A player that cannot be built
          ' leaves the option unset.
          If Nothing Is SoundPlayerObject Then
            SoundFileName = args(i + 1)
            Try
              SoundPlayerObject = New SoundPlayer(SoundFileName)
            Catch ex As System.Exception
              SoundFileName = ""
              SoundPlayerObject = Nothing
            End Try
          End If
        ElseIf (UCase(args(i)) = "/SPEAKHITMESSAGE" Or UCase(args(i)) = "-SPEAKHITMESSAGE") And i < x - 1 Then
          If Nothing Is SoundPlayerObject Then
            SpeakMessage = args(i + 1)
            ' The message is synthesized once into an in-memory WAV stream. The player is built on
            ' a copy of those bytes, so it can replay the sound on every printed hit without
            ' speaking again.
            SpeakSynth.SetOutputToWaveStream(MemoryWavStream)
            SpeakSynth.Speak(SpeakMessage)
            Try
              SoundPlayerObject = New SoundPlayer(New IO.MemoryStream(MemoryWavStream.ToArray))
            Catch ex As System.Exception
              SpeakMessage = ""
              SoundPlayerObject = Nothing
            End Try
          End If
        ElseIf (UCase(args(i)) = "/SCRIPTFILE" Or UCase(args(i)) = "-SCRIPTFILE") And i < x - 1 Then
          ScriptFileName = args(i + 1)
          i = i + 1
        ElseIf (UCase(args(i)) = "/INPUTFILE" Or UCase(args(i)) = "-INPUTFILE") And i < x - 1 Then
          InputFile = args(i + 1)
          i = i + 1
        ElseIf (UCase(args(i)) = "/SCRIPTLANGUAGE" Or UCase(args(i)) = "-SCRIPTLANGUAGE") And i < x - 1 Then
          ScriptLanguage = args(i + 1)
          i = i + 1
        ElseIf (UCase(args(i)) = "/SCRIPTFILE_CHARSET" Or UCase(args(i)) = "-SCRIPTFILE_CHARSET") And i < x - 1 Then
          ScriptFileCharset = args(i + 1)
          i = i + 1
        ElseIf (UCase(args(i)) = "/INPUTFILE_CHARSET" Or UCase(args(i)) = "-INPUTFILE_CHARSET") And i < x - 1 Then
          InputFileCharset = args(i + 1)
          i = i + 1
        ElseIf (UCase(args(i)) = "/PROGRAM" Or UCase(args(i)) = "-PROGRAM") And i < x - 1 Then
          Program = args(i + 1)
          i = i + 1
          ' A program path that does not exist is dropped, so nothing is launched.
          If File.Exists(Program) = False Then
            Program = ""
          End If
        ElseIf (UCase(args(i)) = "/PROGRAMARGS" Or UCase(args(i)) = "-PROGRAMARGS") And i < x - 1 Then
          ProgramArgs = args(i + 1)
          i = i + 1
        ElseIf (UCase(args(i)) = "/PROGRAMTEMPDIR" Or UCase(args(i)) = "-PROGRAMTEMPDIR") And i < x - 1 Then
          ProgramTempDir = args(i + 1)
          i = i + 1
          If Directory.Exists(ProgramTempDir) = False Then
            ProgramTempDir = ""
          End If
        ElseIf (UCase(args(i)) = "/AFTERLINE" Or UCase(args(i)) = "-AFTERLINE") And i < x - 1 Then
          ' DisplayNohit and displayCount are cleared before parsing, so they stay cleared even
          ' when the number fails to parse. In that case the line count keeps its previous value,
          ' and the value argument is still skipped.
          Try
            DisplayNohit = False
            displayCount = False
            displayAfterLine = Long.Parse(args(i + 1))
            If displayAfterLine < 0 Then displayAfterLine = 0
          Catch ex As System.Exception
            'do nothing
          End Try
          i = i + 1
        ElseIf (UCase(args(i)) = "/BEFORELINE" Or UCase(args(i)) = "-BEFORELINE") And i < x - 1 Then
          Try
            DisplayNohit = False
            displayCount = False
            displayBeforeLine = Long.Parse(args(i + 1))
            If displayBeforeLine < 0 Then displayBeforeLine = 0
          Catch ex As System.Exception
            'do nothing
          End Try
          i = i + 1
        End If
        i = i + 1
      Loop 'i
      ' displayBefore is used as a shift buffer with one slot per before-line. Slot 0 holds the
      ' newest held line; for -BeforeLine 3 the slots run 0 to 2.
      If 0 < displayBeforeLine Then
        ReDim displayBefore(CInt(displayBeforeLine - 1))
        For i = 0 To displayBefore.Length - 1
          displayBefore(i) = Nothing
        Next 'i
      End If
      ' The file name display and the external program both need a file name, so they are switched
      ' off when reading standard input.
      If InputFile.Length = 0 Then
        DisplayFileName = False
        Program = ""
        ProgramTempDir = ""
      End If
      ' Only the version banner goes to standard error; the settings summary here goes to standard
      ' output.
      If print_version = True Then
        WriteVersion(CommandLineArgs(0))
        Console.Write("検索文字列 :「" & SearchStr & "」: (")
        Select Case SearchMode
          Case 0
            Console.WriteLine("単純検索)")

          Case 1
            Console.WriteLine("正規表現検索)")

          Case 2
            Console.WriteLine("ユーザ定義関数を使った検索)")
            Console.WriteLine("ScriptLanguage : " & ScriptLanguage)
            Console.WriteLine("ScriptFile : " & ScriptFileName)
            Console.WriteLine("charset : " & ScriptFileCharset)
        End Select
        If 0 < InputFile.Length Then
          Console.WriteLine("入力元(ファイル{charset=" & InputFileCharset & "}) :" & InputFile)
          If DisplayFileName = True Then
            Console.WriteLine("Display FileName: ON")
          End If
          If Program <> "" Then
            If ProgramArgs = "" Then
              Console.WriteLine("プログラム:" & Program)
            Else
              Console.WriteLine("プログラム:" & Program & " " & ProgramArgs)
            End If

            If ProgramTempDir <> "" Then
              Console.WriteLine("プログラム(一時ディレクトリ):" & ProgramTempDir)
            End If
          End If
        Else
          Console.WriteLine("入力元 : 標準入力")
        End If
        If displayGyou = True Then Console.WriteLine("/V(not) : マッチしたものを表示") Else Console.WriteLine("/V : マッチしないものを表示")
        If displayCount = True Then
          Console.WriteLine("/C : ヒットした行数のみ表示")
        Else
          If DisplayIsGyoHAppend = True Then Console.WriteLine("/N : 行数も表示") Else Console.WriteLine("/N(not) : 行数は表示しない")
          If DisplayNohit = True Then
            Console.WriteLine("/DisplayNoHit : on")
          Else
            If displayBeforeLine > 0 Then
              Console.Write("-BeforeLine : ")
              Console.WriteLine(displayBeforeLine)
            End If
            If displayAfterLine > 0 Then
              Console.Write("-AfterLine : ")
              Console.WriteLine(displayAfterLine)
            End If
          End If
        End If
        If 0 < SoundFileName.Length Then
          Console.WriteLine("-SoundFile : " & SoundFileName)
        End If
        If 0 < SpeakMessage.Length Then
          Console.WriteLine("-SpeakMessage : " & SpeakMessage)
        End If
      End If
      Select Case SearchMode
        Case 1
          If iIgnoreCase = True Then
            ' For regex mode the pattern is compiled once, before any input is read.
            myRegexObj = New Regex(args(0), RegexOptions.IgnoreCase Or RegexOptions.Compiled)
          Else
            myRegexObj = New Regex(SearchStr, RegexOptions.Compiled)
          End If

        Case 2
          ' The script engine gets myObj as findObj and the whole script file's text. The script
          ' must define the function run per line. A missing script file makes the StreamReader
          ' throw before any input is read.
          myObj = New myObjClass
          myObj.SearchStr = SearchStr
          mySC = CType(CreateObject("MSScriptControl.ScriptControl"), MSScriptControl.ScriptControl)
          mySC.Language = ScriptLanguage
          mySC.AddObject("findObj", myObj, False)
          tempSR = New StreamReader(ScriptFileName, System.Text.Encoding.GetEncoding(ScriptFileCharset))
          ScriptFileStr = tempSR.ReadToEnd
          'ユーザ定義関数ユーザ定義関数の中身
          tempSR.Close()
          mySC.AddCode(ScriptFileStr)
      End Select


      If 0 < InputFile.Length Then
        ' The charset name is resolved with Encoding.GetEncoding; standard input is read with the
        ' console's own encoding.
        sr = New StreamReader(InputFile, System.Text.Encoding.GetEncoding(InputFileCharset))
      Else
        sr = Console.In
      End If

      cnt = 0 'カウント
      lineNumber = 0 '行数

      str = ""
      backChar = 0 '直前の文字コード
      ' A CR or LF ends a line, and an LF straight after a CR with nothing buffered is skipped, so
      ' CRLF counts once. For "a CR LF CR LF b", the lines are "a", "" and "b" (the last ended at
      ' end of input).
      chrValue = sr.Read
      Do While 0 <= chrValue
        If chrValue = 13 Or chrValue = 10 Then
          If (0 = str.Length) And backChar = 13 And chrValue = 10 Then
            'do nothing
          Else
            ' Every line ending counts, empty lines included, so numbers match the line positions
            ' in the input.
            lineNumber += 1UL
            tempStr = str
            If iIgnoreCase = True Then
              tempStr = UCase(tempStr)
            End If
            '.........検索
            Dim hitFlg As Boolean = False
            Select Case SearchMode
              Case 0
                ' InStr returns 0 when the text is absent. An empty search string matches at
                ' position 1, so every line hits.
                If 0 < InStr(1, tempStr, SearchStr) Then
                  hitFlg = True
                End If

              Case 1
                myRegObj = myRegexObj.Match(tempStr)
                If myRegObj.Success Then
                  hitFlg = True
                End If

              Case 2
                ' ansBool is reset before each call, so a script that never sets it reports no
                ' hit. The script receives the original line, not the uppercased copy, and the
                ' line number as a string.
                myObj.ansBool = False
                myObj.TargetStr = str
                myObj.Line = CStr(lineNumber)
                mySC.Run(iUserDefineFunctionName)
                If myObj.ansBool = True Then
                  hitFlg = True
                End If

              Case Else
            End Select

            ' With /V, displayGyou is False, so lines that fail the test are treated as hits: they
            ' are printed and counted, and they trigger the sound and program.
            If hitFlg = displayGyou Then
              If DisplayFileName = True Then
                ' Clearing the flag makes the file name print only before the first hit.
                DisplayFileName = False
                Console.WriteLine("FileName: " & InputFile & vbCrLf)
              End If
              ' The program runs once, on the first hit, with no wait for it to finish. With no
              ' -ProgramArgs the quoted file name is the argument. Without %s the quoted name is
              ' appended. Otherwise only the first %s is replaced by the unquoted path: "-n %s"
              ' with a.txt gives "-n a.txt".
              If Program <> "" Then
                Dim myPro As New System.Diagnostics.Process()
                myPro.StartInfo.FileName = Program
                If ProgramArgs = "" Then
                  myPro.StartInfo.Arguments = """" & InputFile & """"
                Else
                  If -1 = ProgramArgs.IndexOf("%s") Then
                    myPro.StartInfo.Arguments = ProgramArgs & " """ & InputFile & """"
                  Else
                    myPro.StartInfo.Arguments = Replace(ProgramArgs, "%s", InputFile, 1, 1)
                  End If
                End If
                If ProgramTempDir <> "" Then
                  myPro.StartInfo.WorkingDirectory = ProgramTempDir
                End If
                myPro.Start()
                Program = ""
              End If
              ' Hits are counted even when not in count mode. The script sees Count on its next
              ' call as the number of earlier hits.
              cnt += 1UL
              If SearchMode = 2 Then
                myObj.Count = CStr(cnt)
              End If
              ' Each hit restarts the after-context countdown, so hits inside a window extend it
              ' rather than stacking.
              backgyou = displayAfterLine '後に表示@する行数
              If displayCount = False Then
                ' Held lines print from the highest slot down, oldest first. Each slot is cleared
                ' so a line is never printed twice. With /C nothing prints per hit and no sound
                ' plays.
                If Not displayBefore Is Nothing Then
                  For i = CInt(displayBeforeLine - 1) To 0 Step -1
                    If Not displayBefore(i) Is Nothing Then
                      Console.WriteLine(displayBefore(i))
                      displayBefore(i) = Nothing
                    End If
                  Next 'i
                End If
                Console.WriteLine(CreateDisplayString(DisplayIsGyoHAppend, CLng(lineNumber), str))
                If Not SoundPlayerObject Is Nothing Then
                  SoundPlayerObject.PlaySync()
                End If
              End If
            Else
              If DisplayNohit = True Then
                Console.WriteLine(CreateDisplayString(DisplayIsGyoHAppend, CLng(lineNumber), str))
              End If
              ' Lines inside the after-window are printed and not held. Only lines outside it
              ' enter the before-buffer, so no line appears twice.
              If 0 < backgyou Then
                Console.WriteLine(CreateDisplayString(DisplayIsGyoHAppend, CLng(lineNumber), str))
                backgyou -= 1
              Else
                If Not displayBefore Is Nothing Then
                  For i = CInt(displayBeforeLine - 1) To 1 Step -1
                    displayBefore(i) = displayBefore(i - 1)
                  Next 'i
                  displayBefore(0) = CreateDisplayString(DisplayIsGyoHAppend, CLng(lineNumber), str)
                End If
              End If
            End If
          End If
          str = ""
        Else
          str = str & Convert.ToChar(chrValue)
        End If
        backChar = chrValue
        chrValue = sr.Read
        ' A last line without a line break is ended as if one followed it.
        If chrValue < 0 And 0 < str.Length Then chrValue = 10
      Loop
      sr.Close()
      ' The count is written only after the whole input has been read.
      If displayCount = True Then
        Console.Write("hit count : ")
        Console.WriteLine(cnt)
      End If
    Else
      ' With no arguments at all, only the usage text is shown.
      Usage(ScriptFileName, ScriptFileCharset, ScriptLanguage, CommandLineArgs(0), SpeakMessageOnlyEnglish, VoiceListStr)
    End If

  End Sub

#Region "表示する文字列を作成する"
  'iDispGyo 行番号を表示するときTrue
  'gyo      iDispGyoがTrueのとき表示する行番号
  'iStr     表示する文字列
  Function CreateDisplayString(ByVal iDispGyo As Boolean, ByVal gyo As Long, ByVal iStr As String) As String
    Dim newStr As String = ""
    If iDispGyo = True Then
      newStr = CStr(gyo) & " : "
    End If
    newStr = newStr & iStr
    Return newStr
  End Function
#End Region

#Region "使い方出力"
  'ScriptFileName  スクリプトファイル名
  'iDefaultCharset スクリプトファイルの文字コード
  Sub WriteVersion(ByVal iProgramName As String)
    Dim MyAppVersion As Version = My.Application.Info.Version
    Console.Error.WriteLine(iProgramName & " version " & Convert.ToString(MyAppVersion.Major) & ".0." & Convert.ToString(MyAppVersion.Minor) & "." & Convert.ToString(MyAppVersion.MinorRevision))
    Console.Error.WriteLine("              Create by author@contact.example")
    Dim Runtime As String
    ' Runtime first holds the runtime version the assembly was built against, then the version
    ' running it. It is tagged by pointer size: 4 bytes is Win32, 8 is Win64, anything else is
    ' shown raw.
    Runtime = System.Reflection.Assembly.GetExecutingAssembly.ImageRuntimeVersion
    Console.Error.WriteLine("               Compiled ver." & Runtime)
    Runtime = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion
    If IntPtr.Size = 4 Then
      Runtime &= "(Win32)"
    ElseIf IntPtr.Size = 8 Then
      Runtime &= "(Win64)"
    Else
      Runtime = Runtime & "(IntPtr.Size=" & IntPtr.Size.ToString & ")"
    End If
    Console.Error.WriteLine("               Runtime  ver." & Runtime)
  End Sub

  ''' <summary>
  ''' All usage text goes to standard error after the version banner. The defaults and the
  ''' installed-voice list are filled in from the values Main gathered.
  ''' </summary>
  Sub Usage(ByVal ScriptFileName As String, ByVal iDefaultCharset As String, ByVal iDefaultScriptLanguage As String, ByVal iProgramName As String, ByVal OnlyEnglish As Boolean, ByVal voiceListStr As String)
    WriteVersion(iProgramName)
    Console.Error.WriteLine("usage: " & iProgramName & " 検索文字列 [オプション]....")
    Console.Error.WriteLine("   /VV : 詳細表示")
    Console.Error.WriteLine("   /V  : マッチしなかったものをヒットとする")
    Console.Error.WriteLine("   /N  : 行番号を表示する")
    Console.Error.WriteLine("   /C  : ヒットした行数を表示する")
    Console.Error.WriteLine("   /I  : 大文字/小文字を区別しない")
    Console.Error.WriteLine("   /R  : 検索文字列を正規表現とみなす")
    Console.Error.WriteLine("   /U  : ユーザ定義関数を使用する")
    Console.Error.WriteLine("         既定は 言語:""" & iDefaultScriptLanguage & """ で書かれた """ & ScriptFileName & """ というファイル")
    Console.Error.WriteLine("   -ScriptFile <<スクリプトファイル>>")
    Console.Error.WriteLine("         /U 時のスクリプトファイルを指定する")
    Console.Error.WriteLine("   -ScriptLanguage <<スクリプト言語名>>")
    Console.Error.WriteLine("         /U 時のスクリプト言語名(既定は「" & iDefaultScriptLanguage & "」)")
    Console.Error.WriteLine("   -ScriptFile_CharSet <<文字コード>>")
    Console.Error.WriteLine("         /U 時のスクリプトファイルの文字コード(既定は「" & iDefaultCharset & "」)")
    Console.Error.WriteLine("   -InputFile <<入力ファイル>>")
    Console.Error.WriteLine("         入力元を ""標準入力"" からファイルに切り替える")
    Console.Error.WriteLine("   -DisplayFileName")
    Console.Error.WriteLine("         ヒットしたら一度だけファイル名も表示する")
    Console.Error.WriteLine("   -Program <<外部プログラム>>")
    Console.Error.WriteLine("         ヒットしたらファイルを外部プログラムで起動する")
    Console.Error.WriteLine("   -ProgramArgs <<外部プログラムの引数>>")
    Console.Error.WriteLine("         ヒットしたらファイルを外部プログラムで起動する、その引数(ファイル名は「%s」に置換される)")
    Console.Error.WriteLine("   -ProgramTempDir <<外部プログラムの一時フォルダ>>")
    Console.Error.WriteLine("         ヒットしたらファイルを外部プログラムで起動する、そのワーキングディレクトリ")
    Console.Error.WriteLine("   -InputFile_CharSet <<文字コード>>")
    Console.Error.WriteLine("         入力ファイルの文字コード(既定は「" & iDefaultCharset & "」)")
    Console.Error.WriteLine("   -AfterLine <<行数>>")
    Console.Error.WriteLine("   -BeforeLine <<行数>>")
    Console.Error.WriteLine("         ヒットした前後の行を表示する")
    Console.Error.WriteLine("   -DisplayNoHit")
    Console.Error.WriteLine("         ヒットしなくても表示する")
    Console.Error.WriteLine("   -SoundHitFile ""Wavファイル""")
    Console.Error.WriteLine("         ヒットした際にサウンドを鳴らす")
    If OnlyEnglish = True Then
      Console.Error.WriteLine("   -SpeakHitMessage ""Message"" (Only English)")
    Else
      Console.Error.WriteLine("   -SpeakHitMessage ""文字列""")
    End If

    Console.Error.WriteLine("         ヒットした際にしゃべらせる文字列")
    Console.Error.WriteLine("         voice List is" & vbCrLf & voiceListStr)
  End Sub
#End Region

End Module
