Imports System
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Gzip file helpers: each method deletes any existing OutFile, streams InFile through a GZipStream
''' in chunks, optionally deletes InFile, and reports any exception as False.
''' </summary>
Public Class NComp

    ' ファイルの解凍
    Public Shared Function UnCompressFile(ByVal InFile As String, ByVal OutFile As String, ByVal DeleteFlg As Boolean) As Boolean
        ' VB array bounds are inclusive, so this buffer holds 1025 bytes per chunk.
        Dim bytes(1024) As Byte

        Try

            ' OutFile is removed before InFile is checked, so a missing input still leaves no old
            ' output behind.
            If (System.IO.File.Exists(OutFile)) Then

                System.IO.File.Delete(OutFile)

            End If

            If Not (System.IO.File.Exists(InFile)) Then

                ' This exception only routes control to the Catch, which returns False.
                Throw New System.Exception

            End If

            Dim inStream As New FileStream(InFile, FileMode.Open, FileAccess.Read)
            Dim deStream As New GZipStream(inStream, CompressionMode.Decompress)
            Dim outStream As New FileStream(OutFile, FileMode.Create)

            Using inStream

                Using outStream

                    Using deStream

                        While 1 = 1

                            Dim totalCount As Integer = deStream.Read(bytes, 0, bytes.Length)
                            ' Read returns 0 only at the end of the decompressed data, ending the
                            ' loop.
                            If totalCount <= 0 Then

                                Exit While

                            End If
                            outStream.Write(bytes, 0, totalCount)

                        End While

                    End Using

                End Using

            End Using

            ' This is reached only when no exception occurred, so the input is never deleted after
            ' a failed run.
            If DeleteFlg Then

                System.IO.File.Delete(InFile)

            End If

            UnCompressFile = True

        Catch ex As System.Exception

            UnCompressFile = False

        End Try


    End Function

    ' ファイルの圧縮
    Public Shared Function CompressFile(ByVal InFile As String, ByVal OutFile As String, ByVal DeleteFlg As Boolean) As Boolean
        Dim bytes(1024) As Byte
        Dim totalCount As Integer

        Try

            If (System.IO.File.Exists(OutFile)) Then

                System.IO.File.Delete(OutFile)

            End If

            If Not (System.IO.File.Exists(InFile)) Then

                Throw New System.Exception

            End If

            Dim inStream As New FileStream(InFile, FileMode.Open, FileAccess.Read)
            Dim outStream As New FileStream(OutFile, FileMode.Create)
            ' The gzip stream wraps the output file, so compressed bytes go to OutFile.
            Dim cpStream As New GZipStream(outStream, CompressionMode.Compress)

            Using inStream

                Using outStream

                    ' The innermost Using disposes cpStream first, flushing the final gzip block
                    ' and trailer into outStream before that file is closed.
                    Using cpStream

                        While 1 = 1

                            ' Raw input is read in chunks, and a short last read writes only
                            ' totalCount bytes.
                            totalCount = inStream.Read(bytes, 0, bytes.Length)
                            If totalCount <= 0 Then

                                Exit While

                            End If
                            cpStream.Write(bytes, 0, totalCount)

                        End While

                    End Using

                End Using

            End Using

            If DeleteFlg Then

                System.IO.File.Delete(InFile)

            End If

            CompressFile = True

        Catch ex As System.Exception

            CompressFile = False

        End Try

    End Function


End Class
