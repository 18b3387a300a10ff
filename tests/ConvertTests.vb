<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ConvertTests

   <Fact>
   Public Sub FitsThePictureIntoTheCanvasKeepingItsAspect()
      Dim folder As String = Host.NewFolder()
      Dim inputFile As String = Path.Combine(folder, "in.bmp")
      Host.SolidPicture(inputFile, 400, 300, Color.Red)
      Dim conv As New UPIC_convert

      For Each canvas As Size In {New Size(1100, 850), New Size(850, 1100)}
         Dim outputFile As String = Path.Combine(folder, "out" & canvas.Width & ".bmp")
         Assert.Equal(0, conv.UPIC_conv(inputFile, outputFile, canvas.Width, canvas.Height))
         Using output As Image = Image.FromFile(outputFile)
            Assert.Equal(Imaging.ImageFormat.Bmp.Guid, output.RawFormat.Guid)
            Assert.True(output.Width <= canvas.Width AndAlso output.Height <= canvas.Height)
            Assert.True(output.Width = canvas.Width OrElse output.Height = canvas.Height)
            Assert.Equal(400 / 300, output.Width / output.Height, 2)
         End Using
      Next
   End Sub

   <Fact>
   Public Sub MissingInputGivesANegativeCodeAndNoOutput()
      Dim folder As String = Host.NewFolder()
      Dim outputFile As String = Path.Combine(folder, "out.bmp")
      Assert.True(New UPIC_convert().UPIC_conv(Path.Combine(folder, "none.bmp"), outputFile, 1100, 850) < 0)
      Assert.False(File.Exists(outputFile))
   End Sub

End Class
