' Tests the two image sections of the main window: Split Images, which writes each page of every
' TIFF under the source image folder to its own file in the destination folder, and Convert
' Images, which copies or moves each converted document's page files under resource_path and
' stores an Images row per page. Every test first converts the images sample documents so the
' database has documents to match, then ticks one image section alone and presses Convert.
' ConvertImages lays out the page files the documents link to and puts the window's boxes and copy
' choice back afterward, so the next test starts from the same settings.
Imports System.Drawing
Imports System.IO

Public Class ImagesTests

    <Fact>
    Public Sub SplitImagesWritesOnePageFilePerFrameIntoTheDestinationFolder()
        Dim form = Open()
        ' The source holds a two-page TIFF in a nested folder and a one-page bitmap at its root,
        ' so both a relative path and a single-frame file are split.
        Dim src = NewFolder(), dest = NewFolder()
        Directory.CreateDirectory(Path.Combine(src, "CC", "OPRS", "D1"))
        File.Copy(Path.Combine(DataFolder("images"), "two.tif"), Path.Combine(src, "CC", "OPRS", "D1", "D1.tif"))
        Using page As New Bitmap(8, 8)
            page.Save(Path.Combine(src, "one.tif"), Imaging.ImageFormat.Tiff)
        End Using
        ' The image folder boxes are saved here and put back in the Finally, since the window
        ' instance is shared by every test.
        Dim saved = {form.txtSrcImages.Text, form.txtDestImages.Text}
        form.txtSrcImages.Text = src
        form.txtDestImages.Text = dest
        Dim database As String
        Try
            database = Convert(DataFolder("images"), form.chkSplitImages)
        Finally
            form.txtSrcImages.Text = saved(0)
            form.txtDestImages.Text = saved(1)
        End Try

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' The destination mirrors each file's path below the source folder and adds a four-digit
        ' page suffix, so even the one-page file becomes one_0001.tif.
        Assert.Equal({"/CC/OPRS/D1/D1_0001.tif", "/CC/OPRS/D1/D1_0002.tif", "/one_0001.tif"},
                     Directory.GetFiles(dest, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(dest.Length)).OrderBy(Function(f) f))
        ' Each page file holds its own page alone: page 1 of two.tif is white, page 2 black.
        For Each p In {1, 2}
            ' p of 1 and 2 gives D1_0001.tif and D1_0002.tif.
            Using image As New Bitmap(Path.Combine(dest, "CC", "OPRS", "D1", $"D1_000{p}.tif"))
                Assert.Equal(1, image.GetFrameCount(Imaging.FrameDimension.Page))
                Assert.Equal(If(p = 1, 255, 0), CInt(image.GetPixel(0, 0).R))
            End Using
        Next
        ' The source folder still holds only the original, so the split neither removes it nor
        ' writes page files beside it.
        Assert.Equal({"D1.tif"}, Directory.GetFiles(Path.Combine(src, "CC", "OPRS", "D1")).Select(Function(f) Path.GetFileName(f)))
        ' The log names each file by its path below the source folder, with forward slashes.
        Assert.Contains("processing file ... /CC/OPRS/D1/D1.tif", File.ReadAllText(Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
        Assert.Equal({"Splitting Images/Start Section", "Finished Splitting Images/End Section"},
                     Query(database, "SELECT Comment, Type FROM ConversionLog WHERE ConversionSection = 'SplitImages' ORDER BY LogId").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "/" & r(1)))
    End Sub

    <Fact>
    Public Sub ConvertImagesCopiesEachDocumentsPagesAndStoresTheirImagesRows()
        Dim form = Open()
        ' resource_path left as a new database has it: Resources under the runner's working folder.
        Dim images = NewFolder()
        ' Deleting this page first means the assertion after the run proves the conversion wrote
        ' it rather than an earlier run.
        Dim page = Path.GetFullPath(Path.Combine("Resources", "Images", "OPR", "2021", "Feb", "07", "2020-0002_0002.tif"))
        File.Delete(page)
        ' Passing Nothing leaves resource_path unset, and radCopy keeps the source page files in
        ' place.
        Dim database = ConvertImages(form, images, Nothing, form.radCopy)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        ' 2020-0001 by its ImageKey D1 (both D1_ pages), 2020-0002 by volume 12, pages 345 and 346.
        Assert.Equal({"1 1 2020-0001_0001.tif OPR\2020\Jan\05", "1 2 2020-0001_0002.tif OPR\2020\Jan\05",
                      "2 1 2020-0002_0001.tif OPR\2021\Feb\07", "2 2 2020-0002_0002.tif OPR\2021\Feb\07"},
                     Query(database, "SELECT DocID, PageNumber, FileName, RelativePath FROM Images ORDER BY DocID, PageNumber").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
        Assert.True(File.Exists(page))
        ' The second document's last page is still in the image folder after the copy.
        Assert.True(File.Exists(Path.Combine(images, "CC", "OPRS", "0012", "00120346_0001.tif")))
        ' The second document has no ImageKey, so its pages are found by book 0012 and page 0345
        ' instead.
        Assert.Contains("No Image File Name (ImageKey) for Doc#: 2020-0002 Linking by Vol/Page Book/Vol/Page: /0012/0345",
                        File.ReadAllText(Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
        Assert.Equal({"Converting Images/Start Section", "Finished Converting Images/End Section"},
                     Query(database, "SELECT Comment, Type FROM ConversionLog WHERE ConversionSection = 'Images' ORDER BY LogId").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "/" & r(1)))
    End Sub

    <Fact>
    Public Sub ConvertImagesSkipsAnImageFileAlreadyThereOnlyWhenToldAndMovesWhenTold()
        Dim form = Open()
        Dim images = NewFolder(), resources = NewFolder()
        ' An old file is placed exactly where the first document's first page would be copied,
        ' under its department, year, month and day folders.
        Dim existing = Path.Combine(resources, "Images", "OPR", "2020", "Jan", "05", "2020-0001_0001.tif")
        Directory.CreateDirectory(Path.GetDirectoryName(existing))
        File.WriteAllText(existing, "old")
        ' With radCopySkip the old file keeps its text "old" and the skip is logged, yet all four
        ' Images rows are still stored.
        Dim database = ConvertImages(form, images, resources, form.radCopySkip)
        Assert.Equal("old", File.ReadAllText(existing))
        Assert.Contains("2020-0001_0001.tif image file already exists", File.ReadAllText(Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
        Assert.Equal(4, Query(database, "SELECT * FROM Images").Rows.Count)

        images = NewFolder()
        ' A fresh resource folder means no existing file blocks the move, so radMove leaves no
        ' TIFF behind in the image folder.
        ConvertImages(form, images, NewFolder(), form.radMove)
        Assert.Empty(Directory.GetFiles(images, "*.tif", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub ConvertImagesLogsEachDocumentWhoseImagesCannotBePlaced()
        Dim form = Open()
        ' resource_path lies under a file, so no image folder can be made there.
        Dim blocker = Path.Combine(NewFolder(), "blocker")
        File.WriteAllText(blocker, "")
        Dim database = ConvertImages(form, NewFolder(), Path.Combine(blocker, "Resources"), form.radCopy)

        Assert.Equal("Conversion complete!", form.lblStatus.Text)
        Assert.Empty(Query(database, "SELECT * FROM Images").Rows)
        Assert.Equal({"1 2020-0001 Images Exception", "2 2020-0002 Images Exception"},
                     Query(database, "SELECT DocID, DocNumber, ConversionSection, Type FROM ConversionLog WHERE Comment = 'Exception occurred processing images' ORDER BY DocID").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
    End Sub

    ''' <summary>
    ''' Converts the documents of tests/data/images, points resource_path at resources (if given), lays
    ''' the image files out under images\CC\OPRS and runs Convert Images alone with the given choice.
    ''' </summary>
    Private Function ConvertImages(form As BrilaLio.frmMain, images As String, resources As String, choice As Windows.Forms.RadioButton) As String
        ' Convert unticks chkDocs again, so the later press runs Convert Images alone.
        Dim database = Convert(DataFolder("images"), form.chkDocs)
        If resources IsNot Nothing Then SetResourcePath(database, resources)
        ' The first document's two pages sit in a folder named for its number with its image key
        ' D1 in their names; the second's sit in a folder for book 0012, named by book and page,
        ' 00120345 and 00120346. Each is a copy of the two-page two.tif.
        For Each file In {"2020-0001/D1_0001.tif", "2020-0001/D1_0002.tif", "0012/00120345_0001.tif", "0012/00120346_0001.tif"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(images, "CC", "OPRS", file)))
            IO.File.Copy(Path.Combine(DataFolder("images"), "two.tif"), Path.Combine(images, "CC", "OPRS", file))
        Next
        Dim saved = form.txtDestImages.Text
        form.txtDestImages.Text = images
        choice.Checked = True
        form.chkImages.Checked = True
        Try
            form.btnConvert.PerformClick()
        Finally
            form.chkImages.Checked = False
            ' Ticking radCopy puts the copy choice back for the next test whichever choice this
            ' call ticked.
            form.radCopy.Checked = True
            form.txtDestImages.Text = saved
        End Try
        ' The images run wrote into this same database, because the window kept it in
        ' txtDestDatabase.
        Return database
    End Function

End Class
