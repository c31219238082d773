''' <summary>
''' Provides shared folder helpers: normalizing a path to end in a backslash, extracting a file's
''' folder, testing whether a folder exists or is writable, and copying a folder tree.
''' CheckFolderWrite and GetFolderName build on CheckFolderPathString so that file names can be
''' appended directly. FolderCopy calls itself for each subfolder and records any failure in a local
''' flag instead of stopping, so it copies what it can and returns True only when nothing failed.
''' </summary>
Public Class NFol
	''' <summary>
	''' フォルダへの書き込み権限を確認します。
	''' </summary>
	''' <param name="CheckPath">確認するフォルダ</param>
	''' <returns>True=書き込み可能　False=書き込み不可能</returns>
	''' <remarks></remarks>
	Public Shared Function CheckFolderWrite(ByVal CheckPath As String) As Boolean
		' With On Error Resume Next, a failure to create the probe file does not throw; execution
		' continues and the existence check below decides the result.
		On Error Resume Next
		Dim FNo As Integer
		' An empty path stays empty, so the probe file is then created relative to the current
		' directory.
		CheckPath = CheckFolderPathString(CheckPath)
		FNo = FreeFile()
		FileOpen(FNo, CheckPath & "TempCyvinex.txt", OpenMode.Output)
		FileClose(FNo)
		If NFil.FileExt(CheckPath & "TempCyvinex.txt") = True Then
			System.IO.File.Delete(CheckPath & "TempCyvinex.txt")
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' フォルダパス文字列を、ファイル名を追加できる形にします。（末尾に「\」を追加)
	''' </summary>
	''' <param name="Str">フォルダパス</param>
	''' <returns>末尾に「\」を追加</returns>
	''' <remarks></remarks>
	Public Shared Function CheckFolderPathString(ByVal Str As String) As String
		' An empty string is returned unchanged rather than becoming a lone backslash, which would
		' name the drive root.
		If Str = "" Then Return ""
		If Right(Str, 1) <> "\" Then
			Return Str & "\"
		Else
			Return Str
		End If
	End Function

	''' <summary>
	''' ファイルパスからフォルダパスだけを取得します。
	''' </summary>
	''' <param name="FullPath">フルパスまたはファイル名</param>
	''' <returns>フォルダパス「\」付き</returns>
	''' <remarks></remarks>
	Public Shared Function GetFolderName(ByVal FullPath As String) As String
		' For example, C:\a\b.txt gives C:\a and then C:\a\ here; a bare file name gives an empty
		' folder, which stays empty.
		Return CheckFolderPathString(System.IO.Path.GetDirectoryName(FullPath))
	End Function

	''' <summary>
	''' フォルダの存在を確認します。
	''' </summary>
	''' <param name="Str">フルパス</param>
	''' <returns>True=存在する　False=存在しない</returns>
	''' <remarks></remarks>
	Public Shared Function FolderExt(ByVal Str As String) As Boolean
		If Str = "" Then Return False
		Return System.IO.Directory.Exists(Str)
	End Function

	''' <summary>
	''' フォルダをコピーする
	''' </summary>
	''' <param name="Source">コピー元フォルダ</param>
	''' <param name="Target">コピー先フォルダ</param>
	''' <returns>True = 成功　Fasle = 失敗</returns>
	''' <remarks></remarks>
	Public Shared Function FolderCopy(ByVal Source As String, ByVal Target As String) As Boolean
		' Only subfolders are created before recursing, so the caller must make sure the top-level
		' Target exists for this level's files to copy.
		Try
			Dim CopyFromFolder = New System.IO.DirectoryInfo(Source)
			Dim Flag As Boolean
			For Each foundDirectory As System.IO.DirectoryInfo In CopyFromFolder.GetDirectories
				Try
                    'すでに読み取り専用の属性を含んでいた場合と、読み取り専用の属性を削除するST
					If Convert.ToString(foundDirectory.Attributes, 2).Length > 2 Then '読み取り専用の属性を含んでいた場合
						' The binary form's third character from the right is the bit for value 4
						' (FileAttributes.System), and the entry is copied only when it is 0. A
						' plain directory is 16, "10000", giving "000", so it is copied; 20 gives
						' "10100", then "100", so it is skipped.
						If Mid(Microsoft.VisualBasic.Right(Convert.ToString(foundDirectory.Attributes, 2), 3), 1, 1) = "0" Then
							'移動先に同名のフォルダがない場合、作る
							If FolderExt(System.IO.Path.Combine(Target, foundDirectory.Name)) = False Then System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Target, foundDirectory.Name))
							'サブフォルダのコピー
							If FolderCopy(foundDirectory.FullName, System.IO.Path.Combine(Target, foundDirectory.Name)) = False Then Flag = True
						End If
					Else	'読み取り専用の属性を含んでいなかった場合
						'移動先に同名のフォルダがない場合、作る
						If FolderExt(System.IO.Path.Combine(Target, foundDirectory.Name)) = False Then System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Target, foundDirectory.Name))
						'サブフォルダのコピー
						If FolderCopy(foundDirectory.FullName, System.IO.Path.Combine(Target, foundDirectory.Name)) = False Then Flag = True
					End If
				Catch ex As Exception
					Flag = True
				End Try
			Next

			For Each foundFile As System.IO.FileInfo In CopyFromFolder.GetFiles
				' Files use the same test: values below 4 are always copied, others only when
				' their 4 bit is clear, and skipped files do not set Flag.
				If Convert.ToString(foundFile.Attributes, 2).Length > 2 Then
					If Mid(Microsoft.VisualBasic.Right(Convert.ToString(foundFile.Attributes, 2), 3), 1, 1) = "0" Then
						' Overwrite is True, so a same-named file in Target is replaced.
						Try
                            '上書き許可を有効とする
							System.IO.File.Copy(foundFile.FullName, System.IO.Path.Combine(Target, foundFile.Name), True)
						Catch ex As Exception
							Flag = True
						End Try
					End If
				Else
					Try
						System.IO.File.Copy(foundFile.FullName, System.IO.Path.Combine(Target, foundFile.Name), True)
					Catch ex As Exception
						Flag = True
					End Try
				End If
			Next

			If Flag = True Then
				Return False
			Else
				Return True
			End If
		Catch ex As Exception
			' Reached when enumerating Source fails, for example when it does not exist.
			Return False
		End Try
	End Function

End Class
