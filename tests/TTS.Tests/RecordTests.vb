Public Class RecordTests

    <Fact>
    Public Sub EveryRecordConstructsWithTableAndKeyNames()
        Dim aryTypes = GetType(Global.TTS.BaseRecord).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(Global.TTS.BaseRecord)) AndAlso Not t.IsAbstract).ToList()
        Assert.NotEmpty(aryTypes)
        Dim aryMissing As New List(Of String)
        For Each objType In aryTypes
            Dim objRecord As Global.TTS.BaseRecord = Activator.CreateInstance(objType)
            If String.IsNullOrEmpty(objRecord.GetTableName()) OrElse Not objRecord.GetTableName().StartsWith("tbl") OrElse String.IsNullOrEmpty(objRecord.GetPrimaryFieldName()) Then
                aryMissing.Add(objType.FullName)
            End If
        Next
        Assert.Empty(aryMissing)
    End Sub

End Class
