Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend makes these controls reachable from any code in the same assembly. WithEvents lets
    ''' other parts of this partial class attach handlers with Handles clauses.
    ''' </summary>
    Friend WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' No comment. Nothing in the shown code says what Label12 shows.
    ''' </summary>
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' In the live-readings test this label shows the Vba reading exactly as the device sends it,
    ''' for example "13.2V", so no unit is added or stripped here.
    ''' </summary>
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' When the Vbb reading is 09.8V this label shows "&lt; 10V" rather than the value, as the
    ''' live-readings test expects.
    ''' </summary>
    Friend WithEvents Label37 As System.Windows.Forms.Label
    ''' <summary>
    ''' This is one of the readouts the status test checks. With R2=254 and R3=127 it must keep its
    ''' normal colour while Label13 and Label15 turn red.
    ''' </summary>
    Friend WithEvents Label38 As System.Windows.Forms.Label
    ''' <summary>
    ''' TabPage4 is not among TabControl1's pages once the form has started. Tests add it back
    ''' before clicking the command buttons, so renaming or deleting this field breaks them.
    ''' </summary>
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Panel1 stays disabled until a port opens. Every Button under it except Button36 has its Tag
    ''' written to the port by Button6_Click, and the calibration test expects 35 distinct Tags.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    ''' <summary>
    ''' Handles clauses can name only WithEvents fields, so removing WithEvents from a button here
    ''' stops any handler whose Handles list names that button from compiling. Assigning a different
    ''' Button to one of these fields detaches the handler from the old instance and attaches it to
    ''' the new one.
    ''' </summary>
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A new command button must be declared here, named in Button6_Click's Handles list and given
    ''' a Tag no other button uses, or the count of 35 distinct Tags no longer holds.
    ''' </summary>
    Friend WithEvents Button42 As System.Windows.Forms.Button
End Class
