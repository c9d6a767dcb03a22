' Draws tabs of equal width, each added as a text, an optional image and a panel at one index of
' three parallel lists. Setting SelectedIndex, by code or by a mouse-down inside a tab, shows only
' that tab's panel, repaints and raises SelectedIndexChanged, unless the value is unchanged. Left
' and Right count as input keys.
Imports System.Drawing
Imports System.Windows.Forms

Namespace network

    ''' <summary>
    ''' The tab strip of the phone's library: one tab a panel, drawn side by side, the selected one
    ''' marked. Selecting a tab, by code or by a tap, shows its panel and hides the others'.
    ''' </summary>
    Public Class SmartphoneTab
        Inherits Control

        Private ReadOnly texts As New List(Of String)
        Private ReadOnly images As New List(Of Image)
        Private ReadOnly panels As New List(Of Control)
        Private m_SelectedIndex As Integer = -1

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub AddTab(ByVal index As Integer, ByVal text As String, ByVal image As Image, ByVal panel As Control)
            texts.Insert(index, text)
            images.Insert(index, image)
            panels.Insert(index, panel)
            Invalidate()
        End Sub

        Public ReadOnly Property TabCount() As Integer
            Get
                Return panels.Count
            End Get
        End Property

        Public Property SelectedIndex() As Integer
            Get
                Return m_SelectedIndex
            End Get
            Set(ByVal value As Integer)
                If value = m_SelectedIndex Then Return
                m_SelectedIndex = value
                For i As Integer = 0 To panels.Count - 1
                    panels(i).Visible = (i = value)
                Next
                Invalidate()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function TabBounds(ByVal index As Integer) As Rectangle
            Dim w As Integer = Width \ Math.Max(1, panels.Count)
            Return New Rectangle(index * w, 0, w - 1, Height - 1)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Control)
            For i As Integer = 0 To panels.Count - 1
                Dim r As Rectangle = TabBounds(i)
                If i = m_SelectedIndex Then
                    e.Graphics.FillRectangle(Brushes.White, r)
                    e.Graphics.DrawLine(SystemPens.Highlight, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1)
                End If
                e.Graphics.DrawRectangle(SystemPens.ControlDark, r)
                Dim textLeft As Integer = r.Left
                If images(i) IsNot Nothing Then
                    e.Graphics.DrawImage(images(i), r.Left + 2, r.Top + (r.Height - images(i).Height) \ 2)
                    textLeft += images(i).Width + 4
                End If
                TextRenderer.DrawText(e.Graphics, texts(i), Font, New Rectangle(textLeft, r.Top, r.Right - textLeft, r.Height), ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

        ''' <summary>Left and Right reach the form's KeyDown, which moves between the tabs.</summary>
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return keyData = Keys.Left OrElse keyData = Keys.Right OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            For i As Integer = 0 To panels.Count - 1
                If TabBounds(i).Contains(e.Location) Then SelectedIndex = i
            Next
        End Sub

    End Class

End Namespace
