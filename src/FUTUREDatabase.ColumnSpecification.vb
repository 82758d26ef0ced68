Option Strict On

Partial Public Class FUTUREDatabase
	Inherits GenericWriteableDatabase

#Region "Table Specifications"
	''' <summary>
	''' Represents a column of data from the database table for any column within the database. Relates a specific table row to a specific column and the data within the row's cell for the given column.
	''' </summary>
	''' <remarks></remarks>
	Partial Friend Class ColumnSpecification


		''' <summary>
		''' Produces the "name and type" SQL string for this column.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property NameAndType() As String
			Get
				' A data type not listed below leaves SQLType unset, so the property returns only
				' the column name with no type.
				Dim SQLType As String


				Select Case ParentTable.ParentDatabase.DatabaseType
					Case DatabaseType.ftMicrosoftSQLServer, DatabaseType.ftSqlServerCompact, DatabaseType.ftVistaDb

						Select Case Future_DataType
							Case FutureDataType.ftString

								SQLType = " NVARCHAR(" & StringLength.ToString & ") NULL"

							Case FutureDataType.ftMemo

								SQLType = " NTEXT NULL"


							Case FutureDataType.ftdouble

								If ParentTable.ParentDatabase.DatabaseType = DatabaseType.ftMicrosoftSQLServer Then

									SQLType = " FLOAT(53) NULL"

								Else

									SQLType = " FLOAT NULL"

								End If

							Case FutureDataType.ftBoolean

								SQLType = " BIT NULL"

							Case FutureDataType.ftInteger

								SQLType = " INTEGER NULL"

							Case FutureDataType.ftDate

								SQLType = " DATETIME NULL"


							Case FutureDataType.ftAutoNumber

								' VistaDb is given the identity seed and increment explicitly.
								If ParentTable.ParentDatabase.DatabaseType = DatabaseType.ftVistaDb Then

									SQLType = " INT IDENTITY (1, 1) NOT NULL"

								Else

									SQLType = " INT IDENTITY NOT NULL"

								End If

							Case FutureDataType.ftBinaryLargeObject

								' Only full SQL Server gets VARBINARY(MAX); Compact and VistaDb
								' use IMAGE.
								If ParentTable.ParentDatabase.DatabaseType = DatabaseType.ftMicrosoftSQLServer Then

									SQLType = " VARBINARY(MAX)"

								Else

									SQLType = " IMAGE"

								End If

							Case Else

								Exit Select

						End Select

					Case DatabaseType.ftOracle

						Select Case Future_DataType
							Case FutureDataType.ftString

								SQLType = " VARCHAR(" & StringLength.ToString & ")"

							Case FutureDataType.ftMemo

								SQLType = " CLOB"


							Case FutureDataType.ftdouble

								SQLType = "  DOUBLE PRECISION"

							Case FutureDataType.ftBoolean ' Oracle prior to 23b doesn't have a BOOLEAN type, despite all the documentation, and Devart don't seem to have implemented this feature.

								SQLType = " SMALLINT"

							Case FutureDataType.ftInteger

								SQLType = " INT"

							Case FutureDataType.ftDate

								SQLType = " DATE"

							Case FutureDataType.ftAutoNumber

								SQLType = " NUMBER"

							Case FutureDataType.ftBinaryLargeObject

								SQLType = " BLOB"

							Case Else

								Exit Select

						End Select

					Case DatabaseType.ftSQLite

						Select Case Future_DataType
							Case FutureDataType.ftString

								SQLType = " TEXT" ' Specify length is not needed for SQLite

							Case FutureDataType.ftMemo

								SQLType = " TEXT"


							Case FutureDataType.ftdouble

								SQLType = "  REAL"

							Case FutureDataType.ftBoolean

								SQLType = " INTEGER"

							Case FutureDataType.ftInteger

								SQLType = " INTEGER"

							Case FutureDataType.ftDate

								SQLType = " TEXT" ' Rule: SQLite2 and SQLite3 store dates as per the SQL spec (ISO 8601), which is "YYYY-MM-DD HH:MM:SS.SSS".

							Case FutureDataType.ftAutoNumber

								SQLType = " INTEGER PRIMARY KEY" ' SQLite simplifies auto-increment handling to simply declaring this column as primary key.

							Case FutureDataType.ftBinaryLargeObject

								SQLType = " BLOB"

							Case Else

								Exit Select

						End Select

					Case Else

						Select Case Future_DataType
							Case FutureDataType.ftString

								' Strings over 255 characters become MEMO and lose their length,
								' e.g. StringLength 300 gives " MEMO".
								If StringLength <= 255 Then

									SQLType = " TEXT(" & StringLength.ToString & ")"

								Else

									SQLType = " MEMO"

								End If

							Case FutureDataType.ftMemo

								SQLType = " MEMO"


							Case FutureDataType.ftdouble

								SQLType = " FLOAT"

							Case FutureDataType.ftBoolean

								SQLType = " BIT"

							Case FutureDataType.ftInteger

								SQLType = " INTEGER"

							Case FutureDataType.ftDate

								SQLType = " DATETIME"

							Case FutureDataType.ftAutoNumber

								SQLType = " INT IDENTITY NOT NULL"

							Case FutureDataType.ftBinaryLargeObject

								SQLType = " IMAGE"

							Case Else

								Exit Select

						End Select

				End Select


				' Every type string starts with its own space to separate it from the name, e.g.
				' Name "Depth", ftString, StringLength 50 on SQL Server gives "Depth NVARCHAR(50)
				' NULL".
				Return Name & SQLType

			End Get
		End Property

		''' <summary>
		''' Renames OldColumnName in ParentTable to this column's Name, then marks the column as
		''' present in the database.
		''' </summary>
		Friend Sub RenameOldColumn(ByVal OldColumnName As String)

			With ParentTable.ParentDatabase

				Select Case ParentTable.ParentDatabase.DatabaseType

					Case DatabaseType.ftMicrosoftSQLServer

						' sp_rename takes table and column as one 'table.column' string, and
						' single quotes are doubled because each name sits inside a string
						' literal.
						.Execute("EXEC sp_rename '" & ParentTable.Name.Replace("'", "''") & "." & OldColumnName.Replace("'", "''") & "', '" & Name.Replace("'", "''") & "', 'COLUMN'", True)

					Case DatabaseType.ftOracle
						.Execute("ALTER TABLE " & ParentTable.Name & " RENAME COLUMN " & OldColumnName & " TO " & Name, True)

					' These engines take no rename statement here, so the column is rebuilt. The
					' new column must exist before the copy, and the old one is dropped only after
					' its values are copied, or the data would be lost.
					Case DatabaseType.ftSqlServerCompact, DatabaseType.ftVistaDb

						CreateColumnInDatabase()

						.Execute("UPDATE " & ParentTable.Name & " SET " & Name & " = " & OldColumnName, True)

						ParentTable.DeleteColumn(OldColumnName)

					Case Else

						CreateColumnInDatabase()

						' Same rebuild as above, but this statement ends with a semicolon.
						.Execute("UPDATE " & ParentTable.Name & " SET " & Name & " = " & OldColumnName & ";", True)

						ParentTable.DeleteColumn(OldColumnName)

				End Select

			End With

			' Every branch leaves this column in the table, so the cached flag is set here rather
			' than waiting for a reload of the table list.
			ExistsInDatabase = True

		End Sub

	End Class

#End Region

#Region "Database Classes"

	Public Enum RecentFolderTypes
		OpenRun
		SaveRun
		OpenSpectre
		OpenPlot
		SaveSpectre
		ExportForVOLTS
		ExportToExcel
		OpenTemplate
		SaveTemplate
		ExportForPHDWin
		LoadHistoricalSpectre
		SavePipeline
		OpenPipeline
		SaveImage
		OpenImage
	End Enum

#End Region

End Class
