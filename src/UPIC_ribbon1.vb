Partial Public Class UPIC_ribbon1

   '定数定義================================
   Private Const FILENAME_LANGAGE_SETTING As String = "UpicNotepadOffice.ini"
   '=========================================

   'INIファイルアクセス関数
   ' lpReturnedString alone is written back by the API, so the other strings go in only.
   Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

   Private Sub UPIC_ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
      Dim str_installPath As String = getInstallPath()
      ' The label text comes from the INI file in the install folder, and falls back to 印刷 when
      ' the file or key is absent.
      Me.btnPrint.Label = GetIni("MENU_STRING", "ID001", "印刷", str_installPath & FILENAME_LANGAGE_SETTING)
   End Sub

   ''' <summary>
   ''' UpicNotepadOffice印刷処理実行
   ''' </summary>
   ''' <param name="sender"></param>
   ''' <param name="e"></param>
   ''' <remarks></remarks>
   Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnPrint.Click
      Try
         Dim UPIC As New UPIC_print
         ' The result code from print is not read. An exception, such as no open window, is shown.
         UPIC.print()
      Catch ex As Exception
         System.Windows.Forms.MessageBox.Show("印刷実行中にエラーが発生しました。" & vbNewLine & ex.Message)

      End Try
   End Sub
   ''' <summary>
   ''' INIファイル読込
   ''' </summary>
   ''' <param name="ApName"></param>
   ''' <param name="KeyName"></param>
   ''' <param name="Defaults"></param>
   ''' <param name="Filename"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function GetIni(ByVal ApName As String, _
                          ByVal KeyName As String, _
                          ByVal Defaults As String, _
                          ByVal Filename As String) As String

      Dim RetS As String
      Dim Ln As Integer

      'ファイルの存在チェック
      If Not IO.File.Exists(Filename) Then
         ' A missing file returns the default without calling the API.
         Return Defaults
      End If

      Try
         'RetSに255個のスペースを入れる（苦肉の策）
         RetS = Space(255)

         ' The API writes into this 255-character buffer and ends its result with a NUL, so values
         ' longer than 254 characters come back cut short. The A entry point passes the strings as
         ' ANSI.
         Ln = Len(RetS)

         'INIファイルの読み込み
         GetPrivateProfileString(ApName, KeyName, Defaults, RetS, Ln, Filename)

         'RetSを結果文字列の長さまで切り縮める
         RetS = Left(RetS, InStr(RetS, vbNullChar) - 1)
         ' The value is the text before the first NUL.
         Return RetS


      Catch ex As Exception
         Return Defaults
      End Try

   End Function


   Private Function getInstallPath() As String
      '変数定義========================================================
      '処理結果
      Dim RetStr As String = ""
      'インストールパス
      Dim registPath As String = ""

      '================================================================

      Try

         'レジストリパス名の設定
         registPath = "Software\PLUS\UpicNotepadOffice\"

         ' Reads from HKEY_LOCAL_MACHINE. A missing key or value raises NullReferenceException,
         ' which is caught below, and an empty string is returned, so the INI file is then looked
         ' for by its bare file name.
         Dim regKey As Microsoft.Win32.RegistryKey = _
             Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                 registPath)

         'キーに関連付けられた値を取得
         RetStr = regKey.GetValue("InstallLocation").ToString()

         '閉じる
         regKey.Close()

         ' The trailing backslash lets the INI file name be appended directly.
         RetStr = RetStr & "\"
      Catch ex As System.NullReferenceException
      End Try

      Return RetStr

   End Function
End Class
