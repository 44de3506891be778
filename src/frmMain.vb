Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConvertionStorage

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

End Class
