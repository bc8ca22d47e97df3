Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports WindowsApplication1
Imports Xunit

''' <summary>
''' Drives Form1 from startup as My.Application would create it, with its save dialog aimed at a
''' fresh temp file. Start uses a timer to answer the other form that opens while Show runs, since a
''' modal dialog's message loop lets the timer tick. Each test then checks the recorded dialog
''' titles, the form's state and the written workbook.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' A random name for each test instance keeps runs from reading each other's files.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xlsx")
    Private ReadOnly dialogTitles As New List(Of String)

    ' Shows the main form that My.Application makes, with the file name set in its dialog, and
    ' answers the first dialog that opens over it.
    Private Function Start(ByVal answer As Action(Of Form)) As Form1
        Dim app = WindowsApplication1.My.MyProject.Application
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim form = CType(GetType(WindowsFormsApplicationBase).GetProperty("MainForm", flags).GetValue(app), Form1)
        form.SaveFileDialog1.FileName = file

        Dim timer As New Timer With {.Interval = 500}
        AddHandler timer.Tick,
            Sub()
                ' OpenForms is copied first because closing a dialog changes that collection
                ' during enumeration.
                For Each dialog As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                    If dialog IsNot form Then
                        ' Stopping before answering keeps a later tick from answering the same
                        ' dialog twice.
                        timer.Stop()
                        dialogTitles.Add(dialog.Text)
                        answer(dialog)
                    End If
                Next
            End Sub
        timer.Start()
        form.Show()
        ' Stops the timer when no dialog was answered while Show ran.
        timer.Stop()
        Return form
    End Function

    <Fact>
    Public Sub StartOpensSaveAsAndCancelLeavesForm1OpenWritingNothing()
        Using form = Start(Sub(dialog) dialog.Close())
            Assert.Equal({"Save As"}, dialogTitles)
            Assert.True(form.Visible)
            Assert.False(IO.File.Exists(file))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesFiftyByTenValuesWithTheSerialInE5()
        Using form = Start(Sub(dialog) dialog.AcceptButton.PerformClick())
            Using book As New XLWorkbook(file)
                Dim sheet = book.Worksheet(1)
                ' Ten columns A to J times fifty rows gives 500 filled cells.
                Assert.Equal(500, sheet.Range("A1:J50").CellsUsed().Count())
                Assert.Equal(form.GetDriveSerialNumber(), sheet.Cell("E5").GetString())
            End Using
        End Using
    End Sub

End Class
