' Holds one named field's string values and data type, where ConvertDataType turns a one-letter
' code into a ConvertedDataType that the caller must assign to DataType itself.
Option Strict On
Imports System.Collections.Generic
Public Class DirtyDocumentField

    Private _fieldName As String
    Private _dataType As ConvertedDataType
    ''' <summary>
    ''' Starts as an empty list, so Values and SingleValue work before any setter call; the getter
    ''' hands out this same list, so callers' changes show up here.
    ''' </summary>
    Private _values As New List(Of String)

#Region "Public Properties"

    Public Property FieldName() As String
        Get
            Return _fieldName
        End Get
        Set(ByVal value As String)
            _fieldName = value
        End Set
    End Property

    Public Property DataType() As ConvertedDataType
        Get
            Return _dataType
        End Get
        Set(ByVal value As ConvertedDataType)
            _dataType = value
        End Set
    End Property

    Public Property Values() As List(Of String)
        Get
            Return _values
        End Get
        Set(ByVal value As List(Of String))
            _values = value
        End Set
    End Property

    Public ReadOnly Property SingleValue() As String
        Get
            ' Gives the value only when exactly one is held; zero values and two or more both
            ' yield String.Empty, so callers can't tell those cases apart.
            If _values.Count = 1 Then
                Return _values(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property


#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Only returns the mapped type and leaves _dataType unchanged.
    ''' </summary>
    Public Function ConvertDataType(ByVal dataType As String) As ConvertedDataType

        Select Case (dataType)
            Case "s"
                Return ConvertedDataType.String
            Case "n"
                Return ConvertedDataType.Numeric
            Case "d"
                Return ConvertedDataType.Date
            Case "x"
                Return ConvertedDataType.Null
            ' Any other code, including an empty string, falls back to String, the same result as
            ' "s".
            Case Else
                Return ConvertedDataType.String
        End Select

    End Function
#End Region
End Class
