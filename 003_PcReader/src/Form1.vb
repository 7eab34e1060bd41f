Public Class Form1
    Public Sub New()
        InitializeComponent()

        ' Create a simple ToolStrip control with a label, textbox, and button
        ' that participate in a spring layout. 
        Dim addressToolStrip As New ToolStrip()
        addressToolStrip.Dock = DockStyle.Top
        addressToolStrip.Items.Add(New ToolStripLabel("Address"))
        addressToolStrip.Items.Add(New ToolStripSpringTextBox())
        addressToolStrip.Items.Add(New ToolStripButton("Go"))
        Me.Controls.Add(addressToolStrip)
        Me.Text = "ToolStripSpringTextBox demo"

    End Sub

End Class

''' <summary>
''' A text box that takes whatever toolstrip width the other visible items leave.
''' </summary>
Public Class ToolStripSpringTextBox
    Inherits ToolStripTextBox

    Public Overrides Function GetPreferredSize(constrainingSize As Size) As Size
        ' Use the default size if the text box is on the overflow menu
        ' or is on a vertical ToolStrip.
        If IsOnOverflow OrElse Owner.Orientation = Orientation.Vertical Then
            Return DefaultSize
        End If

        ' Declare a variable to store the total available width as 
        ' it is calculated, starting with the display width of the 
        ' owning ToolStrip.
        Dim width As Integer = Owner.DisplayRectangle.Width

        ' Subtract the width of the overflow button if it is displayed. 
        If Owner.OverflowButton.Visible Then
            width = width - Owner.OverflowButton.Width -
                Owner.OverflowButton.Margin.Horizontal
        End If

        ' Declare a variable to maintain a count of ToolStripSpringTextBox 
        ' items currently displayed in the owning ToolStrip. 
        Dim springBoxCount As Integer = 0

        ' Other items give up their width and margin, while spring boxes give up only their
        ' margin. On a 400-pixel strip with a 50-pixel label and a 30-pixel button, all margins 2,
        ' the box gets 400-52-32-2 = 314.
        For Each item As ToolStripItem In Owner.Items

            ' Ignore items currently on the overflow menu.
            If item.IsOnOverflow Then Continue For

            ' For other items, determine whether they are 
            ' ToolStripTextBox items, and count them; otherwise, 
            ' subtract their width from the available width.
            If TypeOf item Is ToolStripSpringTextBox Then
                springBoxCount += 1
                width -= item.Margin.Horizontal

            Else
                width = width - item.Width - item.Margin.Horizontal
            End If
        Next

        If springBoxCount > 1 Then
            width \= springBoxCount
        End If

        ' If the available width is less than the default width, use the
        ' default width, forcing one or more items onto the overflow menu. 
        If width < DefaultSize.Width Then
            width = DefaultSize.Width
        End If

        ' Retrieve the preferred size from the base class, but change the
        ' width to the calculated width.
        Dim size As Size = MyBase.GetPreferredSize(constrainingSize)
        ' Only the width changes; the height stays as the base class computed.
        size.Width = width
        Return size
    End Function


End Class
