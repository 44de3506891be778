Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Public Class frmMain

#Region "Open Scripts"
  ''' <summary>
  ''' The [server] and [database] tokens must be replaced with real values before any of these
  ''' templates is opened.
  ''' </summary>
  Private Const SQL_CONSTR As String = "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial Catalog=[database];Data Source=[server];"
  Private Const SQL_ADMIN As String = "Provider=SQLOLEDB.1;Persist Security Info=False;Data Source=192.168.96.64;Initial Catalog=[database];User Id=sa;Password=YOUR_PASSWORD;"
  ''' <summary>
  ''' This string has no Provider keyword because SqlConnection rejects one, while the OleDb strings
  ''' above need it.
  ''' </summary>
  Private Const SQL_CLIENT As String = "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;"
  Private Const JET_CONSTR As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=[FilePath]\[Database];"
  ''' <summary>
  ''' Ends with dbq= so the data folder path can be appended directly.
  ''' </summary>
  Private Const TEXT_CONSTR As String = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq="
  Private Const VFP_CONSTR As String = "Driver={Microsoft dBASE Driver (*.dbf)};DriverID=277;Dbq="
  Private Const VFP_OLEDB_CONSTR As String = "Provider=vfpoledb;Data Source=C:\MyDataDirectory\;Collating Sequence=general;"

#End Region
#Region "Class Variables and Properties"


  Private mLogFile As FileStream
  Private mLogWriter As StreamWriter

  Private mWarn As Boolean

  Friend iActualPageCount As Integer


  Friend mDocNum As String
  Friend mDocType As String
  Friend mRecNum As String
  Friend mWorkflowID As String
  Friend mWorkflowStatus As String
  Friend mWfStatusDate As String
  Friend mReturnAdd1 As String
  Friend mReturnAdd2 As String
  Friend mReturnAdd3 As String
  Friend mReturnAdd4 As String
  ''' <summary>
  ''' Decimal keeps fee totals exact in base ten.
  ''' </summary>
  Friend mTotalFees As Decimal
  Friend mRecordDateTime As String
  Friend mDocDate As String
  Friend mGrantor As String
  Friend mGrantee As String
  Friend mPages As Integer
  Friend mReturnDate As String
  Friend mScanDate As String
  Friend mScanPages As Integer
  Friend mVersion As String
  Friend mNotes As String
  Friend mBook As String
  Friend mBookPage As String
  Friend mRelatedBookPage As String
  Friend mImage As String

#End Region

  ''' <summary>
  ''' Controls stay Nothing until InitializeComponent has run, so it must stay first.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    txtSrcServer.Text = My.Settings.SrcServer
    txtSrcDatabase.Text = My.Settings.SrcDatabase
    txtSrcImages.Text = My.Settings.ImageFolder
    txtDestServer.Text = My.Settings.DestServer
    txtDestDatabase.Text = My.Settings.DestDatabase
    txtLog.Text = My.Settings.LogFolder

    lblVersion.Text = "Version " & My.Application.Info.Version.ToString
  End Sub

  Private Sub linkSaveSettings_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkSaveSettings.LinkClicked
    My.Settings.SrcServer = txtSrcServer.Text
    My.Settings.SrcDatabase = txtSrcDatabase.Text
    My.Settings.ImageFolder = txtSrcImages.Text
    My.Settings.DestServer = txtDestServer.Text
    My.Settings.DestDatabase = txtDestDatabase.Text
    My.Settings.LogFolder = txtLog.Text
    My.Settings.Save()
  End Sub

  ''' <summary>
  ''' Both browse buttons pick a folder: the source images folder and the log folder.
  ''' </summary>
  Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSrcBrowse.Click, btnLogBrowse.Click
    Dim target As TextBox = If(sender Is btnSrcBrowse, txtSrcImages, txtLog)

    dlgFolder.SelectedPath = target.Text
    If dlgFolder.ShowDialog() = DialogResult.OK Then
      target.Text = dlgFolder.SelectedPath
    End If
  End Sub

  Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConvert.Click
    Convert()
  End Sub

  ''' <summary>
  ''' False disables the inputs and the Convert button while a run goes on; True enables them again.
  ''' </summary>
  Public Sub SetFormState(ByVal enabled As Boolean)
    gbSource.Enabled = enabled
    gbDest.Enabled = enabled
    gbRun.Enabled = enabled
    gbAreas.Enabled = enabled
    gbImages.Enabled = enabled
    GroupBox1.Enabled = enabled
    btnConvert.Enabled = enabled
    linkSaveSettings.Enabled = enabled
  End Sub

  ''' <summary>
  ''' Shows the status and, during the run, lets the window repaint and answer. The final status
  ''' ends the run, so it is only painted.
  ''' </summary>
  Public Sub UpdateStatus(ByVal status As String, ByVal final As Boolean)
    lblStatus.Text = status
    lblStatus.Refresh()
    If Not final Then
      Application.DoEvents()
    End If
  End Sub

  Public Sub WriteLogEntry(ByVal entry As String)
    mLogWriter.WriteLine(entry)
  End Sub

  ''' <summary>
  ''' Doubles the single quotes so that the value can stand inside a quoted SQL literal.
  ''' </summary>
  Public Function SqlSafe(ByVal value As String) As String
    Return Replace(value & String.Empty, "'", "''")
  End Function

#Region "Destination Lookups"

  ''' <summary>
  ''' Runs a query for one value with one parameter and gives the value as text, or an empty string
  ''' when no row matches.
  ''' </summary>
  Private Function LookupValue(ByVal con As OleDbConnection, ByVal sql As String, ByVal value As String) As String
    Dim cmd As New OleDbCommand

    cmd.Connection = con
    cmd.CommandText = sql
    cmd.Parameters.AddWithValue("@Value", value & String.Empty)
    LookupValue = cmd.ExecuteScalar() & String.Empty
    cmd.Dispose()
  End Function

  Public Function GetDocID(ByVal con As OleDbConnection, ByVal docNumber As String) As Integer
    Return CInt(Val(LookupValue(con, "SELECT DocID FROM Documents WHERE DocNumber = ?", docNumber)))
  End Function

  Public Function GetUserID(ByVal con As OleDbConnection, ByVal userName As String) As Integer
    Return CInt(Val(LookupValue(con, "SELECT UserID FROM Users WHERE UserName = ?", userName)))
  End Function

  Public Function GetStateFromAbbreviation(ByVal con As OleDbConnection, ByVal abbreviation As String) As String
    Return LookupValue(con, "SELECT Abbreviation FROM States WHERE Abbreviation = ?", abbreviation)
  End Function

  Public Function GetStateFromName(ByVal con As OleDbConnection, ByVal name As String) As String
    Return LookupValue(con, "SELECT Abbreviation FROM States WHERE Name = ?", name)
  End Function

  Public Function GetInstrumentID(ByVal con As OleDbConnection, ByVal code As String) As Integer
    Return CInt(Val(LookupValue(con, "SELECT InstrumentID FROM Instruments WHERE Code = ?", code)))
  End Function

  Public Function GetInstrumentIDFromName(ByVal con As OleDbConnection, ByVal name As String) As Integer
    Return CInt(Val(LookupValue(con, "SELECT InstrumentID FROM Instruments WHERE Name = ?", name)))
  End Function

  Public Function GetReceiptID(ByVal con As OleDbConnection, ByVal receiptNumber As String) As Integer
    Return CInt(Val(LookupValue(con, "SELECT ReceiptID FROM Receipts WHERE ReceiptNumber = ?", receiptNumber)))
  End Function

  ''' <summary>
  ''' The newest ReceiptItemID of the receipt, the one just stored.
  ''' </summary>
  Public Function GetReceiptItemId(ByVal con As OleDbConnection, ByVal receiptId As Integer) As Integer
    Return CInt(Val(LookupValue(con, "SELECT MAX(ReceiptItemID) FROM ReceiptItems WHERE ReceiptID = ?", receiptId)))
  End Function

  ''' <summary>
  ''' The receipt to store for a document, or Nothing when it has neither a receipt number nor fees.
  ''' </summary>
  Public Function GetReceipt(ByVal conSrc As OleDbConnection, ByVal conDest As OleDbConnection, ByVal receiptNum As String, ByVal coReceiptNum As String, ByVal returnTitle As String, ByVal recordDateTime As String, ByVal totalFees As Decimal) As Receipt
    If String.IsNullOrEmpty(receiptNum) And totalFees = 0 Then
      Return Nothing
    End If

    Return New Receipt With {.ReceiptNumber = coReceiptNum, .ExternalID = receiptNum, .ReceivedFrom = returnTitle, .ReceiptDate = recordDateTime, .Amount = totalFees}
  End Function

  ''' <summary>
  ''' Whether the destination already holds the ConversionKey table that ConvertDocs creates. The
  ''' query fails where the table does not exist.
  ''' </summary>
  Public Function HasKeyTable() As Boolean
    Dim con As New OleDbConnection
    Dim cmd As New OleDbCommand

    con.ConnectionString = Replace(Replace(SQL_CONSTR, "[database]", txtDestDatabase.Text), "[server]", txtDestServer.Text)
    con.Open()
    cmd.Connection = con
    cmd.CommandText = "SELECT COUNT(*) FROM ConversionKey"

    Try
      cmd.ExecuteScalar()
      Return True
    Catch ex As Exception
      Return False
    Finally
      cmd.Dispose()
      con.Close()
    End Try
  End Function

#End Region

End Class
