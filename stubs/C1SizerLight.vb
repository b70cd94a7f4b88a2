' Replacement of the outside component C1SizerLight: when
' its host form is resized (the start-up sizes every form to the screen), it scales the form's
' controls (a grid's columns too), and their fonts when ResizeFonts is on, in proportion to the change of client size.

Namespace C1.Win.C1Sizer
    Public Class C1SizerLight
        Inherits ComponentModel.Component
        Implements ComponentModel.ISupportInitialize

        Private WithEvents mForm As Form
        Private mBase As Size
        Private mSize As Size
        Private mEnabled As Boolean = True
        Private mInit As Boolean

        Public Property ResizeFonts As Boolean = True

        Public Sub New(ByVal container As ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>While off, resizes are not followed; switching on scales from the size last followed.</summary>
        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(value As Boolean)
                mEnabled = value
                Apply()
            End Set
        End Property

        ''' <summary>Names the host form. The flag is taken as given; the scaling follows Enabled.</summary>
        Public Sub SetAutoResize(ByVal form As Form, ByVal value As Boolean)
            mForm = form
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
            mInit = True
        End Sub

        ' The designer's size is the base. The form's own automatic scaling, still pending in the
        ' designer code, is turned off: this component does the scaling.
        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
            mInit = False
            If mForm Is Nothing Then Exit Sub
            mForm.AutoScaleMode = AutoScaleMode.None
            mBase = mForm.ClientSize
            mSize = mBase
        End Sub

        Private Sub mForm_Resize(sender As Object, e As EventArgs) Handles mForm.Resize
            Apply()
        End Sub

        Private Sub Apply()
            If mForm Is Nothing OrElse mInit OrElse Not mEnabled OrElse mForm.WindowState = FormWindowState.Minimized Then Exit Sub
            Dim lSize = mForm.ClientSize
            If lSize = mSize OrElse mBase.Width = 0 OrElse mBase.Height = 0 OrElse lSize.Width = 0 OrElse lSize.Height = 0 Then Exit Sub
            Dim sx = lSize.Width / mSize.Width, sy = lSize.Height / mSize.Height
            ' Fonts follow the smaller of the two proportions to the designer's size.
            Dim sf = FontScale(lSize) / FontScale(mSize)
            mSize = lSize
            mForm.SuspendLayout()
            ScaleChildren(mForm, sx, sy, sf)
            mForm.ResumeLayout()
        End Sub

        Private Function FontScale(ByVal sz As Size) As Double
            Return Math.Min(sz.Width / mBase.Width, sz.Height / mBase.Height)
        End Function

        ' Parents before children, so that each control's own bounds are the last set. A font
        ' equal to its parent's is inherited and follows the parent; others are scaled here.
        Private Sub ScaleChildren(ByVal parent As Control, ByVal sx As Double, ByVal sy As Double, ByVal sf As Double)
            Dim parentFont = parent.Font
            For Each c As Control In parent.Controls
                Dim ownFont = Not c.Font.Equals(parentFont) OrElse parent Is mForm
                c.SetBounds(CInt(c.Left * sx), CInt(c.Top * sy), CInt(c.Width * sx), CInt(c.Height * sy))
                Dim g = TryCast(c, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
                If g IsNot Nothing Then
                    For k = 0 To g.Cols - 1 : g.ColWidth(k) = CInt(g.ColWidth(k) * sx) : Next
                End If
                If ResizeFonts AndAlso ownFont AndAlso sf <> 1 Then
                    c.Font = New Font(c.Font.FontFamily, CSng(c.Font.Size * sf), c.Font.Style, c.Font.Unit)
                End If
                ScaleChildren(c, sx, sy, sf)
            Next
        End Sub
    End Class
End Namespace
