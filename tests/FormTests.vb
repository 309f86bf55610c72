Imports System.IO
Imports System.Text
Imports Xunit

' The forms and the working folder are shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests drive Form_check as a user would, and read its three counters and its output box after
''' the check runs.
''' </summary>
Public Class FormTests

    ''' <summary>Shows the program's main form, My.Forms' default instance, as the program does.</summary>
    Private Shared Function show_form() As WindowsApp1.Form_check
        ' check_data writes to Form_check's default instance, so only that instance shows the
        ' counters. A form made with New would stay blank. Closing a shown form disposes it, and
        ' My.Forms then builds a fresh one on the next access, so each test starts from an unused
        ' form.
        Dim form = WindowsApp1.My.MyProject.Forms.Form_check
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub Start_opens_with_blank_counters_and_output()
        Dim form = show_form()
        Try
            Assert.Equal("ตรวจสอบข้อมูล", form.Text)
            ' Nothing has been checked yet, so all three counters and the output are still empty
            ' strings.
            Assert.Equal({"", "", "", ""}, {form.num1.Text, form.num2.Text, form.num3.Text, form.TextOut.Text})
        Finally
            form.Close()
        End Try
    End Sub

    ''' <summary>Clicks the check button with a teacher_data.csv of these lines in the working folder.</summary>
    Private Shared Function click_check(ByVal ParamArray lines As String()) As WindowsApp1.Form_check
        ' A random folder gives each call its own teacher_data.csv, so no leftover file from
        ' another test is read.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "teacher_data.csv"), lines, Encoding.UTF8)
        ' read_teacher_data opens the file by a bare name, relative to the process's current
        ' directory. The click must run while the current directory is the new folder. The Finally
        ' puts the old directory back even if the click throws.
        Dim previous = Directory.GetCurrentDirectory()
        Dim form = show_form()
        Try
            Directory.SetCurrentDirectory(folder)
            form.Button_check.PerformClick()
        Finally
            Directory.SetCurrentDirectory(previous)
        End Try
        Return form
    End Function

    <Fact>
    Public Sub Check_counts_and_lists_the_incomplete_persons()
        ' The blank line is skipped, which leaves a header and four persons, so num1 is 4. The
        ' second person's spaces trim to nothing and the trailing comma gives an empty last field,
        ' so two fields are missing. The third line has only two fields, so the position is
        ' missing. That makes 2 complete and 2 incomplete. The numbers in the output count rows of
        ' the list after the skip, which is why the third person is "3.".
        Dim form = click_check("ชื่อ-สกุล,เลขประจำตัวประชาชน,ตำแหน่ง",
                               "นายสมชาย ใจดี,1100100100011,ครู",
                               "นางสมหญิง รักเรียน,  ,",
                               "",
                               "นายสมศักดิ์ ขยัน,1100100100029",
                               "นางสาวมานี มีนา,1100100100037,ครูผู้ช่วย")
        Try
            Assert.Equal({"4", "2", "2"}, {form.num1.Text, form.num2.Text, form.num3.Text})
            Assert.Equal("2. นางสมหญิง รักเรียน : เลขประจำตัวประชาชน, ตำแหน่ง" & vbCrLf &
                         "3. นายสมศักดิ์ ขยัน : ตำแหน่ง", form.TextOut.Text)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Check_of_field_names_alone_counts_nobody()
        ' With the header alone, arr.Count - 1 is 0, so every counter is 0 and joining no lines
        ' gives an empty output.
        Dim form = click_check("ชื่อ-สกุล,เลขประจำตัวประชาชน,ตำแหน่ง")
        Try
            Assert.Equal({"0", "0", "0", ""}, {form.num1.Text, form.num2.Text, form.num3.Text, form.TextOut.Text})
        Finally
            form.Close()
        End Try
    End Sub

End Class
