Imports System
Imports System.IO
Imports System.Text
Imports System.Security
Imports System.Security.Cryptography

''' <summary>
''' DES file encryption: both methods derive Key and IV from the same UTF-8 key string through
''' ResizeBytesArray, so a file decrypts only with the identical string.
''' </summary>
Public Class Ncrypt


    ''' <summary>
    ''' ファイルを暗号化する
    ''' </summary>
    ''' <param name="InputFileName">暗号化されるファイル</param>
    ''' <param name="OutputFileName">暗号化されたファイル</param>
    ''' <param name="key">暗号化に使用するキー文字列</param>
    Public Shared Function EncryptFile(ByVal InputFileName As String, _
                             ByVal OutputFileName As String, _
                             ByVal key As String, _
                                       ByVal DeleteFlg As Boolean) As Boolean

        Try

            '暗号化するファイル
            Dim inFs As New FileStream(InputFileName, FileMode.Open, FileAccess.Read)
            ' The upper bound Length - 1 sizes the array to the whole file, which is read in one
            ' call; an empty file gives a zero-length array.
            Dim infdata(inFs.Length - 1) As Byte
            inFs.Read(infdata, 0, infdata.Length)
            inFs.Close()

            'オブジェクト
            Dim des As New DESCryptoServiceProvider()

            'IVを指定する
            'キーをビット配列にする
            Dim bkey As Byte() = Encoding.UTF8.GetBytes(key)
            'キーとIVは必ず共通のものを使用すること
            des.Key = ResizeBytesArray(bkey, des.Key.Length)
            ' The IV is built from the same key bytes, so for DES (8-byte key and IV) both end up
            ' identical; DecryptFile repeats this exactly.
            des.IV = ResizeBytesArray(bkey, des.IV.Length)


            '暗号化されたデータを書き込むストリーム
            Dim outFs As New FileStream(OutputFileName, FileMode.Create, FileAccess.Write)

            '出力ストリームにCryptoStreamを設定
            Dim encStream As ICryptoTransform = des.CreateEncryptor()

            '暗号化してデータを書き込む
            Dim outStream As New CryptoStream(outFs, encStream, CryptoStreamMode.Write)

            outStream.Write(infdata, 0, infdata.Length)

            ' Closing the CryptoStream writes the final padded block to outFs; closing outFs first
            ' would lose it.
            outStream.Close()

            outFs.Close()

            ' The input is deleted only when DeleteFlg is set and the output exists.
            If NFil.FileExt(OutputFileName) And DeleteFlg Then

                System.IO.File.Delete(InputFileName)

            End If

            Return True

        Catch ex As Exception

            ' Any exception, including a missing input file, yields False.
            Return False

        End Try


    End Function

    ''' <summary>
    ''' 暗号化されたファイルを複号化する
    ''' </summary>
    ''' <param name="CryptoFileName">暗号化されたファイル</param>
    ''' <param name="OutputFileName">複号化するファイル</param>
    ''' <param name="key">複号化に使用するキー文字列</param>
    Public Shared Function DecryptFile(ByVal CryptoFileName As String, _
                             ByVal OutputFileName As String, _
                         ByVal key As String) As Boolean

        ' These are declared outside Try so the Catch can close them and remove partial output.
        Dim inFs As FileStream = Nothing
        Dim outFs As FileStream = Nothing
        Try

            Dim fdata As Byte()

            'オブジェクト
            Dim des As New DESCryptoServiceProvider()

            'キーをビット配列にする
            Dim bkey As Byte() = Encoding.UTF8.GetBytes(key)

            'キーとIVは必ず共通のものを使用すること
            des.Key = ResizeBytesArray(bkey, des.Key.Length)
            ' This must match EncryptFile's derivation, or the final padding check fails and the
            ' Catch runs.
            des.IV = ResizeBytesArray(bkey, des.IV.Length)

            '暗号化されたデータが書き込まれたストリーム
            inFs = New FileStream(CryptoFileName, FileMode.Open, FileAccess.Read)

            '複号化する時は暗号化した時の方法を使用しないとエラーになる
            Dim encStream As ICryptoTransform = des.CreateDecryptor()

            '復号してデータを読み込む
            Dim inStream As New CryptoStream(inFs, encStream, CryptoStreamMode.Read)

            '複号化する
            outFs = New FileStream(OutputFileName, FileMode.Create, FileAccess.Write)
            Dim reader As New StreamReader(inStream)
            fdata = New Byte(255) {}
            Dim readSize As Integer
            Do
                ' Decrypted bytes are copied in 256-byte chunks until Read returns 0.
                readSize = inStream.Read(fdata, 0, fdata.Length)
                If readSize > 0 Then
                    outFs.Write(fdata, 0, readSize)
                End If
            Loop While readSize > 0

            reader.Close()
            outFs.Close()
            inStream.Close()
            inFs.Close()

            Return True

        Catch ex As Exception

            '鍵違い等で失敗した場合はファイルを閉じ、途中まで書いた出力を削除する
            If Not outFs Is Nothing Then
                outFs.Close()
                ' The output file is closed first because Delete cannot remove a file this process
                ' still holds open.
                System.IO.File.Delete(OutputFileName)
            End If
            If Not inFs Is Nothing Then
                inFs.Close()
            End If
            Return False

        End Try

    End Function


    ''' <summary>
    ''' 暗号化等に使用するBytes配列の長さを指定されたサイズに変更する
    ''' </summary>
    ''' <param name="bytes">変更するBytes配列</param>
    ''' <param name="newSize">新しいサイズ</param>
    ''' <returns>変更後のBytes配列</returns>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        ' Fits bytes to newSize. Shorter input is copied and zero-padded: 3 bytes into 8 leave
        ' positions 3 to 7 as 0. Longer input is XOR-folded, with byte i going to position i mod
        ' newSize: 10 bytes into 8 make position 0 = b0 Xor b8 and position 1 = b1 Xor b9.
        Dim newBytes(newSize - 1) As Byte
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next i
        Else
            Dim j As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(j) = CByte(newBytes(j) Xor bytes(i))
                j += 1
                If j >= newBytes.Length Then
                    j = 0
                End If
            Next i
        End If
        Return newBytes
    End Function

End Class
