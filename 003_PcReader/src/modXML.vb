''' <summary>
''' Copies tabular data between XML files and ListView controls through a DataSet. One function
''' loads the first table of a file into a list; the other two save one list, or several lists as
''' separate tables, to a file. A list's column header texts become the column names, each item's
''' text is the first field and its subitems are the rest. Items whose text is "-1" are never saved.
''' Each function returns True only if at least one field value was copied, logs and returns False
''' on any exception, and always disposes its DataSet.
''' </summary>
Module modXML
  Private msModuleName As String = "modXML"

  ''Converts an Xml file into a Listview
  Public Function XMLToListView(MyList As ListView, XmlFile As String, Optional bShowReported As Boolean = True) As Boolean
    XMLToListView = False
    Dim ds As New DataSet

    Try
      ds.ReadXml(XmlFile)
      ' If the first table has no rows, the list is left untouched and False is returned; a file
      ' with no tables throws and is logged.
      If ds.Tables(0).Rows.Count > 0 Then
        MyList.Items.Clear()
        Dim item As ListViewItem
        For i As Short = 0 To ds.Tables(0).Rows.Count - 1
          If bShowReported Then
            item = New ListViewItem
            item.Text = ds.Tables(0).Rows(i).Item(0).ToString
            ' The flag is set inside the column loop, so a one-column table returns False even
            ' though items were added.
            For iColumn As Short = 1 To ds.Tables(0).Columns.Count - 1
              item.SubItems.Add(ds.Tables(0).Rows(i).Item(iColumn).ToString)
              XMLToListView = True
            Next iColumn
            MyList.Items.Add(item)
          Else
            ' With reported rows hidden, only rows whose column at index 11 holds "0" are shown; a
            ' table with fewer columns throws here.
            If ds.Tables(0).Rows(i).Item(11).ToString = "0" Then
              item = New ListViewItem
              item.Text = ds.Tables(0).Rows(i).Item(0).ToString
              For iColumn As Short = 1 To ds.Tables(0).Columns.Count - 1
                item.SubItems.Add(ds.Tables(0).Rows(i).Item(iColumn).ToString)
                XMLToListView = True
              Next iColumn
              MyList.Items.Add(item)
            End If
          End If
        Next i
      End If

    Catch ex As Exception
      WriteToErrorLog(msModuleName, "XMLToListView", ex.Message, Erl)
      XMLToListView = False
    Finally
      ds.Dispose()
      ds = Nothing
    End Try
  End Function

  ' Converts a Listview into an XML file
  Public Function ListViewToXML(MyList As ListView, XmlFile As String, Optional sTableName As String = "Table1") As Boolean
    ListViewToXML = False
    Dim ds As New DataSet
    Try
      Dim dt As DataTable = ds.Tables.Add(sTableName)
      Dim upper As Integer = MyList.Items.Count - 1
      ' Caps the save at the first 50 items; skipped "-1" items still count toward the 50.
      If upper > 49 Then upper = 49

      For iColumn As Integer = 0 To MyList.Columns.Count - 1
        dt.Columns.Add(MyList.Columns(iColumn).Text)
      Next

      For r As Integer = 0 To upper
        If MyList.Items(r).Text = "-1" Then
          Continue For
        Else
          ' VB sizes this array to SubItems.Count plus one; the copy loop below stops one short of
          ' the upper bound, so exactly SubItems.Count values are stored, with SubItems(0) being
          ' the item text.
          Dim s(MyList.Items(r).SubItems.Count) As String
          With MyList.Items(r)
            For i As Integer = 0 To MyList.Items(r).SubItems.Count - 1
              s(i) = .SubItems(i).Text
            Next i
          End With
          Dim NewRow As DataRow
          NewRow = dt.NewRow()
          With NewRow
            For i As Integer = s.GetLowerBound(0) To s.GetUpperBound(0) - 1
              ' An item with more subitems than the list has columns throws here, which aborts the
              ' whole save.
              .Item(i) = s(i)
              ListViewToXML = True
            Next
          End With
          dt.Rows.Add(NewRow)
        End If
      Next

      ds.WriteXml(XmlFile, XmlWriteMode.IgnoreSchema)

    Catch ex As Exception
      WriteToErrorLog(msModuleName, "ListViewToXML", ex.Message, Erl)
      ListViewToXML = False
    Finally
      ds.Dispose()
      ds = Nothing
    End Try
  End Function


  ' Converts several Listviews into one XML file
  Public Function ListViewsToXML(MyLists() As ListView, XmlFile As String) As Boolean
    ListViewsToXML = False
    Dim ds As New DataSet
    Try
      For Each MyList As ListView In MyLists
        ' Each list's control Name becomes its table name, so two lists with the same Name make
        ' Tables.Add throw. Unlike ListViewToXML, there is no 50-item cap.
        Dim dt As DataTable = ds.Tables.Add(MyList.Name)

        For iColumn As Integer = 0 To MyList.Columns.Count - 1
          dt.Columns.Add(MyList.Columns(iColumn).Text)
        Next

        For r As Integer = 0 To MyList.Items.Count - 1
          If MyList.Items(r).Text = "-1" Then
            Continue For
          Else
            Dim s(MyList.Items(r).SubItems.Count) As String
            With MyList.Items(r)
              For i As Integer = 0 To MyList.Items(r).SubItems.Count - 1
                s(i) = .SubItems(i).Text
              Next i
            End With
            Dim NewRow As DataRow
            NewRow = dt.NewRow()
            With NewRow
              For i As Integer = s.GetLowerBound(0) To s.GetUpperBound(0) - 1
                .Item(i) = s(i)
                ListViewsToXML = True
              Next
            End With
            dt.Rows.Add(NewRow)
          End If
        Next
      Next
      ds.WriteXml(XmlFile)

    Catch ex As Exception
      WriteToErrorLog(msModuleName, "ListViewToXML", ex.Message, Erl)
      ListViewsToXML = False
    Finally
      ds.Dispose()
      ds = Nothing
    End Try
  End Function

End Module
