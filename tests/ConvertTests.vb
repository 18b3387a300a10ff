<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConvertTests

   <Fact>
   Public Sub FitsThePictureIntoTheCanvasKeepingItsAspect()
      Dim folder As String = Host.NewFolder()
      Dim inputFile As String = Path.Combine(folder, "in.bmp")
      ' SolidPicture writes PNG data despite the .bmp name, so the format check below proves the
      ' conversion really writes BMP.
      Host.SolidPicture(inputFile, 400, 300, Color.Red)
      Dim outputFile As String = Path.Combine(folder, "out.bmp")
      ' 1100/400 = 2.75 is below 850/300, so width decides and the height becomes 825; the picture
      ' is enlarged, not only shrunk.
      Assert.Equal(0, New UPIC_convert().UPIC_conv(inputFile, outputFile, 1100, 850))
      Using output As Image = Image.FromFile(outputFile)
         Assert.Equal(Imaging.ImageFormat.Bmp.Guid, output.RawFormat.Guid)
         Assert.Equal(New Size(1100, 825), output.Size)
      End Using
   End Sub

   <Fact>
   Public Sub MissingInputGivesANegativeCodeAndNoOutput()
      Dim folder As String = Host.NewFolder()
      Dim outputFile As String = Path.Combine(folder, "out.bmp")
      ' FromFile throws before any Bitmap exists, so nothing is saved.
      Assert.True(New UPIC_convert().UPIC_conv(Path.Combine(folder, "none.bmp"), outputFile, 1100, 850) < 0)
      Assert.False(File.Exists(outputFile))
   End Sub

End Class
