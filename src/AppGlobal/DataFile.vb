Namespace AppGlobal

    ' Reads and adds the rows of App_Data/Data.xml.
    Public Class DataFile

        Private Shared ReadOnly FilePath As String = HostingEnvironment.MapPath("~/App_Data/Data.xml")
        Private Shared ReadOnly WriteLock As New Object

        Public Shared Function Find(ByVal rowName As String, ByVal keyName As String, ByVal key As Object) As XElement
            Return XDocument.Load(FilePath).Root.Elements(rowName).FirstOrDefault(Function(row) row.Attribute(keyName).Value = CStr(key))
        End Function

        ' Adds the row with a new ID, one above the highest ID of its kind, and returns that ID.
        Public Shared Function Add(ByVal row As XElement, ByVal idName As String) As Integer
            SyncLock WriteLock
                Dim doc As XDocument = XDocument.Load(FilePath)
                Dim newID As Integer = doc.Root.Elements(row.Name).Select(Function(r) CInt(r.Attribute(idName))).DefaultIfEmpty(0).Max() + 1
                row.SetAttributeValue(idName, newID)
                doc.Root.Add(row)
                doc.Save(FilePath)
                Return newID
            End SyncLock
        End Function

    End Class

End Namespace
