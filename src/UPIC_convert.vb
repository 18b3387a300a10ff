''' <summary>
''' UPIC変換クラス
''' </summary>
''' <remarks></remarks>
Public Class UPIC_convert

   '----------------------------------------------------------------------
   ' 関数名:   UPIC_conv
   ' 機能:  スライドの画像を縦横比を保ったまま用紙に収まる大きさに変換し、保存する
   ' 引数:   inputFile -Inputが保存した画像ファイル
   '            outputFile -変換した画像を保存するファイル（BMP）
   '            canvasWidth -用紙の幅
   '            canvasHeight -用紙の高さ
   ' 戻り値:   i = 0:成功
   '　　　　　　i < 0:エラー（-19:読込または保存に失敗）
   ' 備考:
   '----------------------------------------------------------------------
   Public Function UPIC_conv(ByVal inputFile As String, ByVal outputFile As String, ByVal canvasWidth As Integer, ByVal canvasHeight As Integer) As Integer
      ' Stays 0 unless a step throws, so any failure to read, scale or save comes back as -19
      ' instead of an exception.
      Dim ret_macro As Integer = 0
      Try
         ' Image.FromFile keeps the input file locked until the Using block disposes it.
         Using input As Image = Image.FromFile(inputFile)
            '縮小率は幅と高さのうち、はみ出す方に合わせる
            Dim rate As Double = Math.Min(canvasWidth / input.Width, canvasHeight / input.Height)
            ' The rate is applied to both sides, which keeps the aspect ratio. For example,
            ' 400x300 fitted to 1100x850 gives rates 2.75 and about 2.83; 2.75 wins, giving
            ' 1100x825. A zero canvas makes a zero-sized Bitmap, which throws and so gives -19.
            Using output As New Bitmap(CInt(input.Width * rate), CInt(input.Height * rate))
               Using g As Graphics = Graphics.FromImage(output)
                  g.DrawImage(input, 0, 0, output.Width, output.Height)
               End Using
               ' Always BMP, whatever extension outputFile has.
               output.Save(outputFile, Imaging.ImageFormat.Bmp)
            End Using
         End Using
      Catch ex As Exception
         ret_macro = -19
      End Try
      Return ret_macro
   End Function

End Class
