Imports System.IO
Imports System.Text

''' <summary>
''' Checks the teacher data for completeness, for Form_check's button.
''' </summary>
Module validate_data

    ''' <summary>
    ''' Reads teacher_data.csv from the working folder: the first row names the fields, each other
    ''' row is one person. Blank lines are skipped.
    ''' </summary>
    Public Function read_teacher_data() As List(Of String())
        Dim rows As New List(Of String())
        For Each line As String In File.ReadAllLines("teacher_data.csv", Encoding.UTF8)
            If line.Trim <> "" Then
                rows.Add(line.Split(","c))
            End If
        Next
        Return rows
    End Function

    ''' <summary>
    ''' Fills the counters of Form_check and returns one line per incomplete person: the number in
    ''' the file, the name and the fields that hold no value.
    ''' </summary>
    Public Function check_data(ByVal arr As List(Of String())) As String
        Dim fields As String() = arr(0)
        Dim result As New List(Of String)

        For i As Integer = 1 To arr.Count - 1
            Dim missing As New List(Of String)
            For f As Integer = 0 To fields.Length - 1
                ' A short line lacks the fields past its end.
                If f >= arr(i).Length OrElse arr(i)(f).Trim = "" Then
                    missing.Add(fields(f))
                End If
            Next
            If missing.Count > 0 Then
                result.Add(i & ". " & arr(i)(0) & " : " & String.Join(", ", missing))
            End If
        Next

        Form_check.num1.Text = arr.Count - 1
        Form_check.num2.Text = arr.Count - 1 - result.Count
        Form_check.num3.Text = result.Count
        Return String.Join(vbCrLf, result)
    End Function

End Module
