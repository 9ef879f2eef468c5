' Stand-in for the Windows Script Control (MSScriptControl.ScriptControl), a COM host that Mono lacks.
' It runs JScript on the NuGet package Jint; there is no engine for any other language here.
Namespace MSScriptControl
  Public Class ScriptControl
    Private ReadOnly myEngine As New Jint.Engine

    ''' <summary>
    ''' Only JScript has an engine; any other language is refused, as for an engine that is not installed.
    ''' </summary>
    Public WriteOnly Property Language As String
      Set(value As String)
        If Not String.Equals(value, "JScript", StringComparison.OrdinalIgnoreCase) Then
          Throw New NotSupportedException("No script engine is installed for the language " & value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Puts the object into the engine under Name; scripts reach its members as Name.member.
    ''' </summary>
    Public Sub AddObject(Name As String, [Object] As Object, Optional AddMembers As Boolean = False)
      myEngine.SetValue(Name, [Object])
    End Sub

    Public Sub AddCode(Code As String)
      myEngine.Execute(Code)
    End Sub

    Public Function Run(ProcedureName As String, ParamArray Parameters() As Object) As Object
      Return myEngine.Invoke(ProcedureName, Parameters).ToObject
    End Function
  End Class
End Namespace
