Imports System.Reflection

''' <summary>
''' Starts the program's window on a copy of a sample phone state (stubs/*.state, copied beside
''' the tests) and reaches the window's own members as the program does.
''' </summary>
Module Phone
    Public ReadOnly Folder As String = IO.Path.GetDirectoryName(GetType(fMain).Assembly.Location)
    Public ReadOnly StatePath As String = IO.Path.Combine(IO.Path.GetTempPath(), "htweakc-tests.state")
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Sub UsePhone(ByVal sample As String)
        IO.File.Copy(IO.Path.Combine(Folder, sample & ".state"), StatePath, True)
        Environment.SetEnvironmentVariable("HTC_PHONE_STATE", StatePath)
    End Sub

    ''' <summary>Opens the window on the sample, running its Load as a start does.</summary>
    Public Function Start(ByVal sample As String) As fMain
        UsePhone(sample)
        Dim form As New fMain
        form.Show()
        Return form
    End Function

    ''' <summary>Closes the window without the exit question.</summary>
    Public Sub Leave(ByVal form As fMain)
        SetField(form, "IsSaved", True)
        form.Close()
        form.Dispose()
    End Sub

    Public Function CallOn(ByVal form As fMain, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return GetType(fMain).GetMethod(name, Members).Invoke(form, args)
    End Function

    Public Function GetField(ByVal form As fMain, ByVal name As String) As Object
        Return GetType(fMain).GetField(name, Members).GetValue(form)
    End Function

    Public Sub SetField(ByVal form As fMain, ByVal name As String, ByVal value As Object)
        GetType(fMain).GetField(name, Members).SetValue(form, value)
    End Sub

    Public Function State() As String
        Return IO.File.ReadAllText(StatePath)
    End Function

    ''' <summary>The value lines ("V type hex name") that the state file holds under a key.</summary>
    Public Function Stored(ByVal key As String) As String()
        Dim result As New List(Of String), inKey As Boolean = False
        For Each line As String In IO.File.ReadAllLines(StatePath)
            If line.StartsWith("K ") Then
                inKey = String.Equals(line.Substring(2), key, StringComparison.OrdinalIgnoreCase)
            ElseIf inKey AndAlso line.StartsWith("V ") Then
                result.Add(line)
            End If
        Next
        Return result.ToArray()
    End Function

    ''' <summary>The line of a DWORD value as the state file holds it.</summary>
    Public Function DWord(ByVal name As String, ByVal value As Integer) As String
        Return "V 4 " & BitConverter.ToString(BitConverter.GetBytes(value)).Replace("-", "").ToLower() & " " & name
    End Function
End Module
