#Region " Imports "

Imports Microsoft.PointOfService

#End Region

Public Class clsBarCode

#Region " Private Members "

  ''' <summary>
  ''' Set only by the constructor; with no setter, the text stays fixed once the object exists.
  ''' </summary>
  Private _LabelText As String = ""

#End Region ' Private Members

  ' ------------------------------------------------------------------------------------------------------------------------------
  Public ReadOnly Property LabelText() As String
    Get
      Return Me._LabelText
    End Get
  End Property

#Region " Constructor "

  ' ------------------------------------------------------------------------------------------------------------------------------
  Public Sub New(ByVal oScanner As Scanner)
    ' ScanDataLabel holds the decoded label, as the scanner is opened with DecodeData set.
    Me._LabelText = System.Text.Encoding.ASCII.GetString(oScanner.ScanDataLabel)
  End Sub 'New

#End Region ' Constructor

  ' ------------------------------------------------------------------------------------------------------------------------------
  Public Overrides Function ToString() As String
    ' For a label of 12 this gives Scanned '12', the line the form logs for each good scan.
    Return String.Format("Scanned '{0}'", Me.LabelText)
  End Function

End Class 'clsBarCode
