' Copies data from one OLE DB database to another, driven by the form's checkboxes, and writes
' progress to a log file. Convert builds both connection strings from SQL_CONSTR, opens the log
' and the connections, then runs each selected step in a fixed order, passing the shared open
' connections to each one. ConvertInstruments and ConvertUsers are two of those steps. GetVariable
' and ClearVariables fill and reset the form's shared m-fields one field at a time, so
' ClearVariables should run before each new set of GetVariable calls.
Imports System.ComponentModel
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the remote client's name when CLIENTNAME is set to something other than "Console",
    ''' otherwise the local machine name. If the variable is missing, the call returns Nothing,
    ''' which VB's string equality treats as equal to "", so the code still falls back to
    ''' Environment.MachineName.
    ''' </summary>
    Public Function GetMachineName() As String
        Dim result As String

        Try
            result = System.Environment.GetEnvironmentVariable("CLIENTNAME")

            If result = "Console" Then
                result = ""
            End If
        Catch ex As Exception
            result = ""
        End Try

        If result = "" Then
            result = Environment.MachineName
        End If

        Return result
    End Function

    ''' <summary>
    ''' Resets most shared fields; mDocNum, mScanDate, mScanPages and mNotes are not reset here, so
    ''' they keep their last values until GetVariable assigns them again.
    ''' </summary>
    Public Sub ClearVariables()
        mDocType = String.Empty
        mRecNum = String.Empty
        mWorkflowID = String.Empty
        mWorkflowStatus = String.Empty
        mWfStatusDate = Nothing
        mReturnAdd1 = String.Empty
        mReturnAdd2 = String.Empty
        mReturnAdd3 = String.Empty
        mReturnAdd4 = String.Empty
        mTotalFees = Nothing
        mRecordDateTime = Nothing
        mDocDate = Nothing
        mGrantor = String.Empty
        mGrantee = String.Empty
        mPages = Nothing
        mReturnDate = Nothing
        mVersion = String.Empty
        mBook = String.Empty
        mBookPage = String.Empty
        mRelatedBookPage = String.Empty
        mImage = String.Empty

    End Sub

    ''' <summary>
    ''' Normalizes value by the type code, then stores it in the m-field named by field. An unknown
    ''' type code leaves the value as it is, and an unknown field name is ignored.
    ''' </summary>
    Public Sub GetVariable(ByVal field As String, ByVal value As String, ByVal type As String)
        Dim result As String = String.Empty

        'Convert the value based on type
        Select Case type
            Case "s"
                ' Appending String.Empty turns a Nothing value into "".
                value = value & String.Empty
            Case "x"
                value = Nothing
            Case "d"
                ' Drops the last three characters, then trims. For example, a 12-character value
                ' keeps its first 9. A value shorter than 3 characters makes Substring throw, and
                ' Nothing throws as well.
                value = Trim(value.Substring(0, value.Length - 3))
            Case "n"
                ' Val reads only the leading number, so "12abc" becomes "12" and non-numeric text
                ' becomes "0".
                value = CStr(Val(value & String.Empty))
        End Select

        Select Case field
            Case "System_DocumentType"
                mDocType = value
            Case "IdocSysProp_ReceiptNumber"
                mRecNum = value
            Case "System_IDoc_AttachmentId"
                mImage = value
            Case "System_ExternalId"
                mDocNum = value
            Case "version"
                mVersion = value
            Case "Workflow_Event_Id"
                mWorkflowID = value
            Case "wfStatus"
                mWorkflowStatus = value
            Case "wfStatusDate"
                mWfStatusDate = value
            Case "ReturnAddress1"
                mReturnAdd1 = value
            Case "ReturnAddress2"
                mReturnAdd2 = value
            Case "ReturnAddress3"
                mReturnAdd3 = value
            Case "ReturnAddress4"
                mReturnAdd4 = value
            Case "TotalFees"
                mTotalFees = value
            Case "NumPages"
                mPages = value
            Case "RecordingDate"
                mRecordDateTime = value
            Case "DocDate"
                mDocDate = value
            Case "GrantorName"
                mGrantor = value
            Case "GranteeName"
                mGrantee = value
            Case "Mailback"
                mReturnDate = value
            Case "RelatedBookPage"
                mRelatedBookPage = value
            Case "Book"
                mBook = value
            Case "BookPage"
                mBookPage = value
            Case "ScanDate"
                mScanDate = value
            Case "ScanPages"
                mScanPages = value
            Case "Comments"
                mNotes = value
        End Select
    End Sub

    Public Sub Convert()
        Dim sqlSrc As New OleDb.OleDbConnection
        Dim sqlDest As New OleDb.OleDbConnection
        Dim conSrc As New OleDb.OleDbConnection
        Dim destSTR As String
        ' Both connection strings come from SQL_CONSTR, with the [database] placeholder replaced
        ' first and then [server].
        Dim SrcServer As String = txtSrcServer.Text
        Dim SrcDB As String = txtSrcDatabase.Text
        Dim DestServer As String = txtDestServer.Text
        Dim DestDB As String = txtDestDatabase.Text
        Dim srcSTR As String
        Dim LogLoc As String

        'Create the source connection string
        srcSTR = Replace(Replace(SQL_CONSTR, "[database]", SrcDB), "[server]", SrcServer)

        'Create the destination connection string
        destSTR = Replace(Replace(SQL_CONSTR, "[database]", DestDB), "[server]", DestServer)

        LogLoc = txtLog.Text

        'Clean up the log location
        If LogLoc.EndsWith("\") = False Then LogLoc = LogLoc & "\"

        'Log entry
        Me.Cursor = Cursors.WaitCursor
        ' Disables the form while the conversion runs. The Finally block enables it again.
        SetFormState(False)

        ' A failed step or connection still closes the log and the connections and gives the form
        ' back before the exception goes on.
        Try
            ' FileMode.Append creates log.txt if it is missing and otherwise adds to the end, so
            ' each run adds a new block to the existing log.
            mLogFile = New IO.FileStream(LogLoc & "log.txt", IO.FileMode.Append)
            mLogWriter = New IO.StreamWriter(mLogFile)

            WriteLogEntry("Begin conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")

            'Open the database connections
            sqlSrc.ConnectionString = srcSTR
            sqlSrc.Open()
            sqlDest.ConnectionString = destSTR
            sqlDest.Open()

            ' Sets DataController to use the same destination server and database as sqlDest, for
            ' steps that store through DataController, such as ConvertInstruments.
            ConversionStorage.DataController.CreateConnectionString(txtDestServer.Text, txtDestDatabase.Text)

            'Insert the customers
            If chkCust.Checked Then
                WriteLogEntry("Converting customers...")
                ConvertCust(sqlSrc, sqlDest)
            End If

            'Insert the party lookups
            If chkPartyLookup.Checked Then
                WriteLogEntry("Converting party lookups...")
                ConvertPartyLookups(sqlSrc, sqlDest)
            End If


            'Insert the users
            If chkUsers.Checked Then
                WriteLogEntry("Converting users...")
                ConvertUsers(sqlSrc, sqlDest)
            End If

            'Insert the subdivisions
            If chkSubdiv.Checked Then
                WriteLogEntry("Converting subdivisions...")
                ConvertSubdiv(sqlSrc, sqlDest)
            End If

            'Instruments
            If chkInst.Checked Then
                WriteLogEntry("ConvertingInstruments...")
                ConvertInstruments(sqlSrc, sqlDest)
            End If

            'Documents, parties, legals
            If chkDocs.Checked Or chkParties.Checked Or chkLegals.Checked Or chkAssessorNumbers.Checked Then
                If chkDocs.Checked Then
                    WriteLogEntry("Converting documents...")
                End If
                If chkParties.Checked Then
                    WriteLogEntry("Converting parties...")
                End If
                If chkLegals.Checked Then
                    WriteLogEntry("Converting legals...")
                End If
                If chkAssessorNumbers.Checked Then
                    WriteLogEntry("Converting assessor numbers...")
                End If
                ConvertDocs(sqlSrc, sqlDest)
            End If

            'Marriage applications
            If chkMarriage.Checked Then
                WriteLogEntry("Converting marriage license applications...")
                ConvertMarriageApps(sqlSrc, sqlDest)
            End If

            'Related bookpage
            If chkRelated.Checked Then
                WriteLogEntry("Converting related docs...")
                ConvertRelatedDocs(sqlSrc, sqlDest)
            End If


            'Images
            If chkImages.Checked Then
                WriteLogEntry("Converting images...")
                ConvertAllImages(sqlSrc, sqlDest)

            End If

            ' The two trailing newlines leave a blank gap between runs in the appended log.
            WriteLogEntry("End conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]" & Environment.NewLine & Environment.NewLine)
            mLogWriter.Flush()

            UpdateStatus("Conversion complete!", True)
        Finally
            ' Runs whether the steps succeed or throw. The log is closed only if its writer was
            ' created.
            If mLogWriter IsNot Nothing Then mLogWriter.Close()
            Me.Cursor = Cursors.Default
            SetFormState(True)

            'Close the database connections
            sqlSrc.Close()
            sqlSrc.Dispose()
            sqlDest.Close()
            sqlDest.Dispose()
        End Try

        ' This line is reached only when no exception escaped the Try block.
        MessageBox.Show("Done")
    End Sub

    ''' <summary>
    ''' Builds the instrument list from two XML setting rows in the source database and stores the
    ''' list through DataController. Codes from the first row are cut to 15 characters and codes
    ''' from the second row to 10. Names from both rows are cut to 50. Each cut is logged.
    ''' </summary>
    Public Sub ConvertInstruments(ByVal conSrc As OleDb.OleDbConnection, ByVal conDest As OleDb.OleDbConnection)
        Dim cmdSrc As New OleDb.OleDbCommand
        Dim cmdDest As New OleDb.OleDbCommand

        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        Dim sql As String = "SELECT XMLDOCUMENT FROM SETTINGXML WHERE SETTINGNAME = 'empire.idoc.doctype.GeneralRecordings'"
        cmdSrc.CommandText = sql
        ' The setting is stored as a byte array and parsed by XmlConverter.
        Dim r As Byte() = CType(cmdSrc.ExecuteScalar, Byte())
        Dim xml As New XmlConverter(r)

        ' Pairs each subtype's abbreviation with its description. A subtype missing either element
        ' makes .Value throw.
        Dim genAbrv = From s In xml.Elements.<subDocTypes>.<subtype> Select Abbreviation = s.Element("abbreviation").Value, Value = s.Element("description").Value

        Dim insts As New List(Of Instrument)

        Dim id As String = String.Empty
        Dim instrName As String = String.Empty

        For Each inst In genAbrv
            instrName = inst.Value
            If instrName.Length > 50 Then
                WriteLogEntry("Truncating instrument " & instrName)
                ' For example, a 60-character description keeps its first 50 characters, and the
                ' full name is logged first.
                instrName = instrName.Substring(0, 50)
            End If

            id = inst.Abbreviation
            If id.Length > 15 Then
                WriteLogEntry("Truncating code for instrument " & instrName & ": " & id)
                id = id.Substring(0, 15)
            End If

            insts.Add(New Instrument With {.Code = id, .Name = instrName})
        Next

        'Minutes
        sql = "SELECT XMLDOCUMENT FROM SETTINGXML WHERE SETTINGNAME = 'empire.idoc.doctype.MINUTES'"
        cmdSrc.CommandText = sql
        r = CType(cmdSrc.ExecuteScalar, Byte())
        xml = New XmlConverter(r)

        Dim minAbrv = From s In xml.Elements.<subDocTypes>.<subtype> Select Abbreviation = s.Element("abbreviation").Value, Value = s.Element("description").Value

        For Each inst In minAbrv
            instrName = inst.Value
            If instrName.Length > 50 Then
                WriteLogEntry("Truncating instrument " & instrName)
                instrName = instrName.Substring(0, 50)
            End If

            id = inst.Abbreviation
            If id.Length > 10 Then
                WriteLogEntry("Truncating code for instrument " & instrName & ": " & id)
                id = id.Substring(0, 10)
            End If

            insts.Add(New Instrument With {.Code = id, .Name = instrName})
        Next

        ' All instruments from both settings are stored in a single call after both lists are
        ' read.
        ConversionStorage.DataController.Instruments.StoreInstruments(insts)

        cmdSrc.Dispose()
        cmdDest.Dispose()
    End Sub

    ''' <summary>
    ''' Copies every row of XUSER into Users, one INSERT at a time over the open source reader.
    ''' </summary>
    Public Sub ConvertUsers(ByVal conSrc As OleDb.OleDbConnection, ByVal conDest As OleDb.OleDbConnection)
        Dim cmdSrc As New OleDb.OleDbCommand
        Dim cmdDest As New OleDb.OleDbCommand
        Dim daSrc As New OleDb.OleDbDataAdapter
        Dim rdr As OleDb.OleDbDataReader
        Dim dt As New DataTable
        Dim sql As String

        cmdSrc.Connection = conSrc
        cmdDest.Connection = conDest

        sql = "SELECT * FROM XUSER"
        cmdSrc.CommandText = sql

        rdr = cmdSrc.ExecuteReader()

        While rdr.Read
            Dim userID As String
            Dim userName As String
            Dim password As String
            Dim active As Integer

            ' VB's & operator treats DBNull as an empty string, so null columns become "".
            userID = rdr("USERID") & String.Empty
            ' User IDs longer than 20 characters keep their first 20, and the original value is
            ' logged first.
            If userID.Length > 20 Then
                WriteLogEntry("Truncating user name :" & userID)
                userID = userID.Substring(0, 20)
            End If
            userName = rdr("USERNAME") & String.Empty
            password = rdr("PASSWORD") & String.Empty
            ' Val turns "1" into 1 and an empty or non-numeric value into 0.
            active = Val(rdr("ACTIVE") & "")

            UpdateStatus("Converting users " & userID, False)

            ' Every converted user gets CashdrawerID 1. Text values pass through SqlSafe before
            ' they are placed in the statement.
            sql = "INSERT INTO Users ([UserName], [FullName], [Password], [CashdrawerID], [Active]) VALUES ('" & _
                SqlSafe(userID) & "', '" & SqlSafe(userName) & "', '" & SqlSafe(password) & "', " & _
                1 & ", " & active & ")"
            cmdDest.CommandText = sql
            Try
                cmdDest.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogEntry("Exception occurred writing user " & userID)
            End Try
        End While

        ' The reader must be closed before cmdSrc can run another query on the same connection.
        rdr.Close()

        cmdSrc.Dispose()
        cmdDest.Dispose()
    End Sub

End Class
