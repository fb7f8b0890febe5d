' Stand-in for the Windows Script Host shell object (ProgId WScript.Shell), which the add-in makes with
' CreateObject("WSCRIPT.SHELL") to reach the registry. There is no registry here: the values are kept
' in registry.txt in the current folder, one FULL\KEY\NAME=value a line, so that they outlive a run
' and can be set before one. Names are matched without regard to case, as the registry's are.
<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell
    Private Const FileName As String = "registry.txt"

    Private Shared Function Load() As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If IO.File.Exists(FileName) Then
            For Each line In IO.File.ReadAllLines(FileName)
                Dim at = line.IndexOf("="c)
                If at > 0 Then values(line.Substring(0, at)) = line.Substring(at + 1)
            Next
        End If
        Return values
    End Function

    Private Shared Sub Save(ByVal values As Dictionary(Of String, String))
        IO.File.WriteAllLines(FileName, values.Select(Function(v) v.Key & "=" & v.Value))
    End Sub

    ''' <summary>A value that is not there throws, as the real object does.</summary>
    Public Function RegRead(ByVal Name As String) As Object
        Dim value As String = Nothing
        If Not Load().TryGetValue(Name, value) Then Throw New ArgumentException("Unable to open registry key """ & Name & """ for reading.")
        Return value
    End Function

    Public Sub RegWrite(ByVal Name As String, ByVal Value As Object, Optional ByVal Type As String = "REG_SZ")
        Dim values = Load()
        values(Name) = CStr(Value)
        Save(values)
    End Sub

    ''' <summary>A value that is not there throws, as the real object does.</summary>
    Public Sub RegDelete(ByVal Name As String)
        Dim values = Load()
        If Not values.Remove(Name) Then Throw New ArgumentException("Unable to remove registry key """ & Name & """.")
        Save(values)
    End Sub
End Class
