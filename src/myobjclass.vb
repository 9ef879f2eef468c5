''' <summary>
''' A COM-visible object handed to the script engine as findObj. Main sets SearchStr once, then sets
''' TargetStr, Line and Count around each script call, and reads ansBool back as the hit result. Its
''' constructor resets every field, and it lets scripts create COM objects and write to standard
''' output or standard error.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class myObjClass
  Public SearchStr As String 'Searchする文字列
  Public ansBool As Boolean 'Myfunc内答え
  Public TargetStr As String '検索対象文字列, MyFunc引数
  Public tempStr As String
  Public Line As String 'MyFunc引数
  Public Count As String 'MyFunc引数

  Public Sub New()
    myFormat()
  End Sub

  Public Sub myFormat()
    Me.ansBool = False 'Myfunc内答え
    Me.SearchStr = "" 'Searchする文字列
    Me.TargetStr = "" '検索対象文字列, MyFunc引数
    Me.tempStr = ""
    Me.Line = "0" 'MyFunc引数
    Me.Count = "0" 'MyFunc引数
  End Sub

  Public Function CreateObject(ByVal iStr As String) As Object
    Return Microsoft.VisualBasic.Interaction.CreateObject(iStr)
  End Function

  Public Sub ConsoleWriteLine(ByVal iStr As String)
    Console.WriteLine(iStr)
  End Sub

  Public Sub ConsoleWrite(ByVal iStr As String)
    Console.Write(iStr)
  End Sub

  Public Sub ConsoleErrorWriteLine(ByVal iStr As String)
    Console.Error.WriteLine(iStr)
  End Sub

  Public Sub ConsoleErrorWrite(ByVal iStr As String)
    Console.Error.Write(iStr)
  End Sub


End Class
