' Builds an Excel workbook that hides the C: drive's volume serial among random values. On load
' the form reads the serial as hex and opens a save dialog. Confirming it fills a 50 by 10 block
' with random hex, writes the serial at row 5, column 5, saves to the chosen path and closes the
' form.
Imports System.Data.OleDb

Public Class Form1

    Dim MyConnection As OleDbConnection


    Dim droga1 As String
    Dim numerek As String

    Dim aplikacja = CreateObject("Excel.Application")
    Dim skoroszyt, arkusz

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

        skoroszyt = aplikacja.Workbooks.add

        arkusz = skoroszyt.Worksheets(1)

        Randomize()

        For x = 1 To 50
            For y = 1 To 10

                ' Rnd returns values from 0 up to but not including 1, so each cell gets the hex
                ' of a number below 10000000; for example, 0.5 becomes 4C4B40.
                arkusz.cells(x, y).value = Hex(Rnd() * 10000000)
            Next
        Next

        ' This runs after the loop, so the serial overwrites that cell's random value.
        arkusz.cells(5, 5).value = numerek


        skoroszyt.SaveAs(SaveFileDialog1.FileName)

        skoroszyt.close()

        Me.Close()
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        numerek = GetDriveSerialNumber()

        SaveFileDialog1.ShowDialog()

    End Sub

    Function GetDriveSerialNumber() As String

        Dim nSerialNumber As Integer
        Dim oDrive, oFSO

        oFSO = CreateObject("Scripting.FileSystemObject")

        oDrive = oFSO.GetDrive(oFSO.GetDriveName("c:\"))

        With oDrive
            If .IsReady Then
                nSerialNumber = .SerialNumber
            Else
                ' Hex turns -1 into FFFFFFFF, which marks a drive that was not ready.
                nSerialNumber = -1
            End If
        End With

        oDrive = Nothing
        oFSO = Nothing

        GetDriveSerialNumber = Hex(nSerialNumber)

    End Function

End Class
