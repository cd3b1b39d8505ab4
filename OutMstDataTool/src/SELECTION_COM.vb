''' <summary>
''' Files of the distribution: the workbook in C:\SELECTION\Work, packed with a password, and the
''' distribution zip in C:\SELECTION\Output.
''' </summary>
Module SELECTION_COM

    Private Const WORK_PATH As String = "C:\SELECTION\Work\"
    Private Const OUTPUT_PATH As String = "C:\SELECTION\Output\"
    Private Const DIST_ZIP As String = "MSTDATA_UPDATE.zip"

    ''' <summary>
    ''' The password of MSTDATA.zip, made from the random number and the date alone, so whoever
    ''' reads date.txt can make it again.
    ''' </summary>
    Public Function LockZIPFilePass(iRandNum As Integer, strDate As String) As String
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Dim hash As Byte() = sha.ComputeHash(Text.Encoding.ASCII.GetBytes(strDate & "-" & iRandNum.ToString))
            Return BitConverter.ToString(hash, 0, 8).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' Makes the work and output folders when missing, and MSTDATA.xlsx with the five sheets the
    ''' form writes, so a first run on a new machine works.
    ''' </summary>
    Public Sub pfOpeFile()
        Directory.CreateDirectory("C:\SELECTION\Work")
        Directory.CreateDirectory("C:\SELECTION\Output")
        If Not File.Exists(WORK_PATH & "MSTDATA.xlsx") Then
            Using objBook As New XLWorkbook()
                For Each strSheetName As String In {"プルダウン用", "プルダウン定義", "a_既設データ", "b_組合せデータ", "c_マスタデータ"}
                    objBook.Worksheets.Add(strSheetName)
                Next
                objBook.SaveAs(WORK_PATH & "MSTDATA.xlsx")
            End Using
        End If
    End Sub

    Public Sub pfDelFile(strPath As String)
        If File.Exists(strPath) Then
            File.Delete(strPath)
        End If
    End Sub

    ''' <summary>
    ''' Removes the previous run's zip files.
    ''' </summary>
    Public Sub pfReductionFile()
        pfDelFile(WORK_PATH & "MSTDATA.zip")
        pfDelFile(OUTPUT_PATH & DIST_ZIP)
    End Sub

    ''' <summary>
    ''' Packs MSTDATA.xlsx into MSTDATA.zip, encrypted with strPass.
    ''' </summary>
    Public Sub CompressFile_P(strPass As String)
        Using zip As New ZipOutputStream(File.Create(WORK_PATH & "MSTDATA.zip"))
            zip.Password = strPass
            AddZipEntry(zip, "MSTDATA.xlsx")
        End Using
    End Sub

    ''' <summary>
    ''' Packs MSTDATA.zip and date.txt, with no password, into the distribution zip.
    ''' </summary>
    Public Sub CompressFile()
        Using zip As New ZipOutputStream(File.Create(OUTPUT_PATH & DIST_ZIP))
            AddZipEntry(zip, "MSTDATA.zip")
            AddZipEntry(zip, "date.txt")
        End Using
    End Sub

    ''' <summary>
    ''' Adds the work folder's file of that name as an entry of the same name.
    ''' </summary>
    Private Sub AddZipEntry(zip As ZipOutputStream, strName As String)
        zip.PutNextEntry(New ZipEntry(strName) With {.DateTime = Now})
        Using fs As FileStream = File.OpenRead(WORK_PATH & strName)
            fs.CopyTo(zip)
        End Using
        zip.CloseEntry()
    End Sub

End Module
