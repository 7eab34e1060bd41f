''' <summary>
''' Form1's address strip, whose spring text box takes the width the other items leave.
''' </summary>
<Collection("PcReader folder")>
Public Class FormTests
    <Fact>
    Public Sub Form1_SpringTextBoxTakesTheWidthTheOtherItemsLeave()
        Using myForm As New Form1
            ' Show makes the form lay out, so the strip and its items get real widths.
            myForm.Show()
            Dim myStrip As ToolStrip = myForm.Controls.OfType(Of ToolStrip).Single
            ' Two client widths check that the box follows resizing in both directions.
            For Each iWidth As Integer In {451, 700}
                myForm.ClientSize = New Size(iWidth, 333)
                ' DoEvents lets the pending layout run before any width is read.
                Application.DoEvents()
                Dim myBox As ToolStripSpringTextBox = myStrip.Items.OfType(Of ToolStripSpringTextBox).Single
                ' The expected width is the strip's display width, minus the box's own margins,
                ' minus the width and margins of every other item.
                Dim iLeft As Integer = myStrip.DisplayRectangle.Width - myBox.Margin.Horizontal -
                    myStrip.Items.Cast(Of ToolStripItem).Where(Function(i) i IsNot myBox).Sum(Function(i) i.Width + i.Margin.Horizontal)
                Assert.Equal(iLeft, myBox.Width)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SpringTextBoxes_ShareTheWidthLeft()
        Using myForm As New Form
            Dim myStrip As New ToolStrip
            myStrip.Items.Add(New ToolStripLabel("Address"))
            myStrip.Items.Add(New ToolStripSpringTextBox)
            myStrip.Items.Add(New ToolStripSpringTextBox)
            myForm.Controls.Add(myStrip)
            myForm.ClientSize = New Size(600, 200)
            myForm.Show()
            Application.DoEvents()
            Dim myBoxes As ToolStripSpringTextBox() = myStrip.Items.OfType(Of ToolStripSpringTextBox).ToArray
            ' The space left after the label's width and all items' margins is split evenly.
            ' Integer division means a remainder of 517 gives each box 258.
            Dim iLeft As Integer = myStrip.DisplayRectangle.Width - myStrip.Items(0).Width -
                myStrip.Items.Cast(Of ToolStripItem).Sum(Function(i) i.Margin.Horizontal)
            Assert.Equal(iLeft \ 2, myBoxes(0).Width)
            Assert.Equal(iLeft \ 2, myBoxes(1).Width)
        End Using
    End Sub
End Class
