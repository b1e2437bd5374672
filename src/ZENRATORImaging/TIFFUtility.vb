Imports System.Drawing.Imaging
Imports System.IO
Imports Conversions


Namespace ZENRATORImaging
Public Class TIFFUtility

    Public Sub SplitMultiPageTiff(ByVal multiPageFile As String, ByVal docNumber As String, ByVal destinationPath As String, ByVal annHandler As AnnotationHandler)

        Dim encoderParams As New EncoderParameters(1)
        Dim bmpImage As Bitmap = Nothing
        Dim encoder As ImageCodecInfo = Nothing
        Dim numPages As Integer
        Dim targetFile As String

        ' Appended so the folder and the file name can be joined by plain concatenation when each
        ' page is saved.
        If Not destinationPath.EndsWith("\") Then
            destinationPath &= "\"
        End If

        ' Picks the first installed encoder whose MIME type is image/tiff; if none matched,
        ' encoder is still Nothing when Save is called.
        For Each enc In ImageCodecInfo.GetImageEncoders()
            If enc.MimeType = "image/tiff" Then
                encoder = enc
                Exit For
            End If
        Next

        ' GDI+ encodes CCITT Group 4 only for 1-bit black-and-white images, so pages in other
        ' pixel formats can make Save throw.
        encoderParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Compression, EncoderValue.CompressionCCITT4)

        If File.Exists(multiPageFile) Then
            Try
                ' Image.FromFile keeps the source file locked until the bitmap is disposed after
                ' the loop; if loading fails, bmpImage stays Nothing and the split below is
                ' skipped.
                bmpImage = Image.FromFile(multiPageFile)
            Catch ex As Exception
                frmMain.WriteLogEntry(docNumber & "> could not open file " & multiPageFile & ". Unable to convert image.")
            End Try

            If bmpImage IsNot Nothing Then
                Try
                numPages = bmpImage.GetFrameCount(System.Drawing.Imaging.FrameDimension.Page)
                ' Page numbers in names are 1-based and padded to four digits, while frame indexes
                ' are 0-based: a three-page file for "A12" yields A12-0001.tif, A12-0002.tif and
                ' A12-0003.tif from frames 0, 1 and 2.
                For i As Integer = 1 To numPages
                    targetFile = docNumber & "-" & i.ToString.PadLeft(4, "0"c) & ".tif"

                    bmpImage.SelectActiveFrame(FrameDimension.Page, i - 1)
                    ' The handler runs after the frame is selected and before the save, so
                    ' anything it draws on the bitmap ends up in that page's output file.
                    If annHandler IsNot Nothing Then
                        annHandler(bmpImage, docNumber, i)
                    End If
                    bmpImage.Save(destinationPath & targetFile, encoder, encoderParams)

                Next
                Finally
                bmpImage.Dispose()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same split as the other overload, but pages are named docNumber_NNNN.tif with an underscore
    ''' and there is no annotation step.
    ''' </summary>
    Public Sub SplitMultiPageTiff(ByVal multiPageFile As String, ByVal docNumber As String, ByVal startPage As Integer, ByVal destinationPath As String)

        Dim bmpImage As Bitmap = Nothing
        Dim enc As ImageCodecInfo = Nothing
        Dim numPages As Integer, targetFile As String
        Dim encParams As New EncoderParameters(1)

        If Not destinationPath.EndsWith("\") Then
            destinationPath &= "/"
        End If

        For Each codec In ImageCodecInfo.GetImageEncoders()
            If codec.MimeType = "image/tiff" Then
                enc = codec
                Exit For
            End If
        Next

        encParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Compression, EncoderValue.CompressionCCITT4)

        If File.Exists(multiPageFile) Then
            Try
                bmpImage = Image.FromFile(multiPageFile)
            Catch ex As Exception
                frmMain.WriteLogEntry(docNumber & "> could not open file " & multiPageFile & ". Unable to convert image.")
            End Try

            If bmpImage IsNot Nothing Then
                Try
                numPages = bmpImage.GetFrameCount(System.Drawing.Imaging.FrameDimension.Page)
                ' Pages are numbered on from startPage, so they follow those the destination
                ' already holds: startPage 3 writes frame 0 as _0003.
                For i As Integer = startPage To startPage + numPages - 1
                    targetFile = docNumber & "_" & i.ToString.PadLeft(4, "0"c) & ".tif"

                    bmpImage.SelectActiveFrame(FrameDimension.Page, i - startPage)
                    bmpImage.Clone(New Rectangle(0, 0, bmpImage.Width, bmpImage.Height), bmpImage.PixelFormat).Save(destinationPath & targetFile, enc, encParams)
                Next
                Finally
                bmpImage.Dispose()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes the current row of an ODBC reader, finds the matching destination document, and splits
    ''' its multi-page image into a folder for that document; any exception is swallowed and only
    ''' recorded in bImageFileSplitFailed.
    ''' </summary>
    Public Sub ProcessMultipageFilesInAdvance(ByVal dr As Odbc.OdbcDataReader, ByVal con As SqlClient.SqlConnection, ByVal imageFolder As String, ByVal Dept As String, ByVal iDept As Integer, ByVal status As Status)

        Dim fileName As String = String.Empty
        Dim DocID As Integer = 0
        Dim StartPg As Integer = 0

        Dim DocNumber As String, instrument As String, book As String, page As String
        Dim numPages As Integer
        Dim imageDir As String, newImageDir As String, docName As String

        Try
            DocNumber = GetDataField(dr, "publicid")
            instrument = GetDataField(dr, "instrumentnumber")
            book = GetDataField(dr, "bookreel")
            page = GetDataField(dr, "pageframe")
            ' Val reads leading digits and yields 0 for non-numeric text, and the appended empty
            ' string turns a Nothing value into text.
            numPages = CInt(Val(GetDataField(dr, "pages") & ""))

            imageDir = GetDataField(dr, "imagedirectory")

            ' The document name is instrument and book joined, then a dash and the page:
            ' instrument "2005", book "12" and page "34" give "200512-34".
            docName = String.Format("{0}{1}-{2}", instrument, book, page)
            DocID = GetDocID(con, docName, iDept)
            ' StartPg is one past the number of pages the destination already holds for this
            ' document.
            StartPg = GetDocPages(con, DocID) + 1

            fileName = DocNumber & ".tif"

            ' The fixed UNC server prefix of the source directory is replaced with the local
            ' imageFolder, and the text after the last backslash is then cut off; a path with no
            ' backslash makes Substring throw, which ends in the Catch below.
            newImageDir = imageDir.Replace("\\192.168.1.5\", imageFolder)

            newImageDir = newImageDir.Substring(0, newImageDir.LastIndexOf("\"))

            If Not String.IsNullOrEmpty(Dept) Then
                Dept += "\"
            End If

            If Not Directory.Exists(newImageDir & "\" & Dept & docName) Then
                Directory.CreateDirectory(newImageDir & "\" & Dept & docName)
            End If

            status.UpdateStatus("Processing multi-page images for document " & docName, False)

            ' The image is looked for under the publicid plus ".tif" in that directory, and its
            ' pages are written into the Dept subfolder named after docName.
            If File.Exists(newImageDir & "\" & fileName) Then
                SplitMultiPageTiff(newImageDir & "\" & fileName, docName, StartPg, newImageDir & "\" & Dept & docName)
            End If
        Catch ex As Exception
            'Skip this error, most likely caused by error in procesing multi-page file
            bImageFileSplitFailed = True
        End Try

    End Sub

    ''' <summary>
    ''' Callback given each page before it is saved; the bitmap is passed ByRef and page is the
    ''' 1-based page number.
    ''' </summary>
    Public Delegate Sub AnnotationHandler(ByRef image As System.Drawing.Bitmap, docNumber As String, page As Integer)

End Class
End Namespace
