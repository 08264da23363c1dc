' Declares the main window as a designer-generated partial Windows Forms class: a long list of
' WithEvents controls, plus a large set of form-level arrays, counters and lookup tables that
' every method of the class shares and that keep their values between events. The lookup tables
' are parallel arrays, so an entry in one is matched to the others only by its index. The
' constructor builds the controls, and Dispose tears down the designer's component container
' before the base form.
Imports System.IO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new instance to
    ''' one of these fields moves its handlers to the new control.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ToolTip is a component rather than a control, so the designer normally registers it in the
    ''' components container that Dispose releases.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents ListBox6 As System.Windows.Forms.ListBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents ListBox7 As System.Windows.Forms.ListBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ListBox8 As System.Windows.Forms.ListBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ComboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents ComboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ComboBox12 As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ComboBox13 As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label

    ''' <summary>
    ''' These arrays are declared without bounds, so each is Nothing until it is ReDim'd or
    ''' assigned. Code that reads one before then throws a NullReferenceException. They are declared
    ''' in pairs (m1/int1, m2/int2, m3/int3, mpatt/intpatt), and each pair is presumably indexed in
    ''' step.
    ''' </summary>
    Dim m1() As Double
    Dim int1() As Double
    Dim m2() As Double
    Dim int2() As Double
    Dim m3() As Double
    Dim int3() As Double
    Dim mpatt() As Double
    Dim intpatt() As Double
    Dim sl() As String
    Dim filename, filename1, filename2, filename3 As String
    Dim line, line1 As String
    Dim drs, drs1, drs2, drs3 As String
    ''' <summary>
    ''' Integer and Double fields start at 0 and are never reset automatically, so any value left by
    ''' one event is still there for the next.
    ''' </summary>
    Dim i, i1, ii, nm1, nm2, nm3, pp, nf, fr, npf, minfrl, maxfrl As Integer
    Dim minm1, maxm1, maxint1, minm2, maxm2, maxint2, minm3, maxm3, maxint3 As Double
    Dim mmin, mmax, mminst, mmaxst, mr, mshift, maxint1z, maxint2z, maxint3z, maxint1c, maxint2c, maxint3c As Double
    Dim lmbdx, lmbux, lmbdxsh, lmbuxsh, rmbdx, rmbux, xmin, xmax, xshift, ltx, lty, ltx2, lty2, ltx3, lty3, maxh, maxw As Integer
    Dim rmbdy1, rmbdy2, rmbdy3, rmbuy, rmbdxz As Integer
    Dim g As Graphics
    ''' <summary>
    ''' A new Font instance is created once for each form, when the field initializers run.
    ''' </summary>
    Dim df As New Font("Courier New", 8.25)
    Dim x1, y1, x2, y2 As Integer
    Dim bm As Bitmap
    Dim pb As PictureBox
    Dim ms As MemoryStream
    Dim tepc1(), tepz1() As Integer
    Dim minch, maxch, minfrm, maxfrm As Double
    Dim h2Oav, h3av As Double
    Dim h, a, a1, a2, b, c, x, y, ym1, ym2, z As Double
    Dim afrm, a1frm, a2frm, bfrm, cfrm, xfrm, yfrm, ym1frm, ym2frm, zfrm As Double
    Dim pr, prm As Double
    Dim tc, th, tn, tox, ts, tepa, tepb, tepc, tepx, tepy, tepz, teppr1, ch, tepmax, pexp As Integer
    Dim prs, it, aar As String
    ''' <summary>
    ''' Holds 20 characters. Each table below with 20 entries is read by the same zero-based
    ''' position as the character in this string.
    ''' </summary>
    Dim aars = "ACDEFGHIKLMNPQRSTVWY"
    ''' <summary>
    ''' Holds 20 entries in the same order as aars, so position k belongs to character aars(k).
    ''' </summary>
    Dim aarscp() As Integer = {0, 1, 1, 1, 0, 0, 1, 0, 2, 0, 0, 2, 0, 2, 4, 1, 1, 0, 1, 1}
    ''' <summary>
    ''' rc, rh, rn, ro and rs each hold 20 entries aligned with aars. For example, position 5 is the
    ''' character G, and it reads rc 2, rh 3, rn 1, ro 1 and rs 0 across these five tables.
    ''' </summary>
    Dim rc() As Integer = {3, 3, 4, 5, 9, 2, 6, 6, 6, 6, 5, 4, 5, 5, 6, 3, 4, 5, 11, 9}
    Dim rh() As Integer = {5, 5, 5, 7, 9, 3, 7, 11, 12, 11, 9, 6, 7, 8, 12, 5, 7, 9, 10, 9}
    Dim rn() As Integer = {1, 1, 1, 1, 1, 1, 3, 1, 2, 1, 1, 2, 1, 2, 4, 1, 1, 1, 2, 1}
    Dim ro() As Integer = {1, 1, 3, 3, 1, 1, 1, 1, 1, 1, 1, 2, 1, 2, 1, 2, 2, 1, 1, 2}
    Dim rs() As Integer = {0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' Holds 20 Double entries in the same order as aars.
    ''' </summary>
    Dim aaravm() As Double = {71.0793, 103.1437, 115.0892, 129.1162, 147.1778, 57.0522, 137.1421, 113.1604, 128.1752, 113.1605, 131.1978, 114.1045, 97.1174, 128.1316, 156.1886, 87.0787, 101.1057, 99.1334, 186.2148, 163.1772}
    ''' <summary>
    ''' comp(7) has upper bound 7, giving indices 0 to 7, so it covers positions 1 through natom
    ''' with index 0 spare.
    ''' </summary>
    Dim natom = 7
    Dim comp(7) As Integer
    ''' <summary>
    ''' npeak and mim each have 8 entries (indices 0 to natom) with zero at index 0, so real entries
    ''' start at index 1. The largest npeak value is 4, which matches abund's upper column bound.
    ''' </summary>
    Dim npeak() As Integer = {0, 2, 2, 2, 3, 4, 2, 2}
    Dim mim() As Double = {0, 12.0000, 1.0078, 14.0031, 15.9949, 31.9721, 1.0078, 1.0078}
    ''' <summary>
    ''' This array is 8 rows by 5 columns, with indices 0 to 7 and 0 to 4. It starts filled with
    ''' zeros until it is populated.
    ''' </summary>
    Dim abund(7, 4) As Double
    Dim d(), cpatt() As Double
    Dim max, prec, mimass As Double
    Dim p, q, k, l As Integer
    ''' <summary>
    ''' Declared unbounded like the Double arrays, so it must be sized before use.
    ''' </summary>
    Dim mmpatt() As Boolean
    Dim istart, istop As Integer
    Dim tep As Integer
    Dim ep2start, ep2opt, ep3opt As Integer
    Dim mt, mt2, mt3, D2Ocont, r21, r22, r23, r22max, r23max, mpattav, intcutoff, r2cutoff As Double
    Dim p0, p1, p2, q0, q1, q2, pmin, qmax As Integer
    Dim c0, c1, c2 As Double
    ''' <summary>
    ''' The cpatt and cpattd families are declared side by side with the same suffixes (0, 1, 2,
    ''' 210, 012), and all start as Nothing.
    ''' </summary>
    Dim cpatt0(), cpatt1(), cpatt2(), cpatt210(), cpatt012() As Double
    Dim cpattd0(), cpattd1(), cpattd2(), cpattd210(), cpattd012() As Double
    Dim int1mmax As Double
    Dim it1 As String

    ''' <summary>
    ''' Field initializers such as the tables and df run before this body. InitializeComponent must
    ''' run before any control field is touched, because until then those fields are Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose runs even if releasing the components
        ' throws, so the form's own handle is still cleaned up.
        Try
            ' When disposing is False (a call from the finalizer), managed components are left
            ' alone and only the base cleanup runs. components may be Nothing when the designer
            ' registered nothing into it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
