Imports System.Drawing
Imports System.IO

Public Class ImagesTests

    <Fact>
    Public Sub SplitImagesWritesOnePageFilePerFrameIntoTheDestinationFolder()
        Dim form = Open()
        Dim src = NewFolder(), dest = NewFolder()
        Directory.CreateDirectory(Path.Combine(src, "CC", "OPRS", "D1"))
        File.Copy(Path.Combine(DataFolder("images"), "two.tif"), Path.Combine(src, "CC", "OPRS", "D1", "D1.tif"))
        Using page As New Bitmap(8, 8)
            page.Save(Path.Combine(src, "one.tif"), Imaging.ImageFormat.Tiff)
        End Using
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
        Assert.Equal({"/CC/OPRS/D1/D1_0001.tif", "/CC/OPRS/D1/D1_0002.tif", "/one_0001.tif"},
                     Directory.GetFiles(dest, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(dest.Length)).OrderBy(Function(f) f))
        ' Each page file holds its own page alone: page 1 of two.tif is white, page 2 black.
        For Each p In {1, 2}
            Using image As New Bitmap(Path.Combine(dest, "CC", "OPRS", "D1", $"D1_000{p}.tif"))
                Assert.Equal(1, image.GetFrameCount(Imaging.FrameDimension.Page))
                Assert.Equal(If(p = 1, 255, 0), CInt(image.GetPixel(0, 0).R))
            End Using
        Next
        Assert.Equal({"D1.tif"}, Directory.GetFiles(Path.Combine(src, "CC", "OPRS", "D1")).Select(Function(f) Path.GetFileName(f)))
        Assert.Contains("processing file ... /CC/OPRS/D1/D1.tif", File.ReadAllText(Path.Combine(form.txtLogFolder.Text, "ConversionLog.txt")))
        Assert.Equal({"Splitting Images/Start Section", "Finished Splitting Images/End Section"},
                     Query(database, "SELECT Comment, Type FROM ConversionLog WHERE ConversionSection = 'SplitImages' ORDER BY LogId").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "/" & r(1)))
    End Sub

End Class
