Public Class TSException
    Inherits Exception

    ''' <summary>Separator in ToString</summary>
    Private strNEW_LINE_CHR As String = "<br>"
    Private m_colTSExceptions As ArrayList

    ''' <summary>
    ''' Parametrized constructor that takes Arraylist of TSExceptions objects raised from BR
    ''' and assigns to local member variable.
    ''' </summary>
    ''' <param name="colTSExceptions">The Arraylist of TSExceptions objects.</param>
    Sub New(ByRef colTSExceptions As ArrayList)
        m_colTSExceptions = colTSExceptions
    End Sub

    ''' <summary>
    ''' Overides the base implementation of toString() with the Collection of TSExceptions
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>The String to be displayed in the catch{} block at the client side</remarks>
    Overrides Function ToString() As String
        Dim objTSError As TSError
        Dim strMessage As String = ""
        Dim iIndex As Integer
        For iIndex = 0 To m_colTSExceptions.Count - 1
            objTSError = CType(m_colTSExceptions(iIndex), TSError)
            strMessage = strMessage & "Error No. : " & (iIndex + 1) & strNEW_LINE_CHR
            strMessage = strMessage & "Error Id : " & objTSError.ErrorId & strNEW_LINE_CHR
            strMessage = strMessage & "Title : " & objTSError.Title & strNEW_LINE_CHR
            strMessage = strMessage & "Class : " & objTSError.ClassName & strNEW_LINE_CHR
            strMessage = strMessage & "Field : " & objTSError.FieldName & strNEW_LINE_CHR
            strMessage = strMessage & "Description : " & objTSError.Description & strNEW_LINE_CHR
            strMessage = strMessage & "Provided Value : " & objTSError.ProvidedValue & strNEW_LINE_CHR
            strMessage = strMessage & strNEW_LINE_CHR
            objTSError = Nothing
        Next

        Return strMessage
    End Function

    ''' <summary>
    ''' Returns the Collection of TSException objects
    ''' </summary>
    ''' <returns>ArrayList</returns>
    Public Function GetErrorsException() As ArrayList
        Return m_colTSExceptions
    End Function
End Class
