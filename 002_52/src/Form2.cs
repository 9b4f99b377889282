/*
 * A modal speed dialog that loads Form1's text box value each time it becomes visible and writes
 * its own text back only when OK is clicked. Button1's property setter connects the Click handler,
 * so the assignment inside InitializeComponent is what wires OK to Button1_Click. The
 * VisibleChanged handler is attached in the constructor.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace レッスン5_2
{
    /// <summary>
    /// The speed dialog that 速度(S) &gt; 設定... shows modally. OK hands its text to Form1's text
    /// box, whose own check sets the bar and the timer; キャンセル closes it and changes nothing.
    /// </summary>
    public class Form2 : System.Windows.Forms.Form
    {

        internal virtual Label Label1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Label1;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Label1 = value;
            }
        }

        internal virtual TextBox TextBox1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _TextBox1;
            }
            [DebuggerNonUserCode()]
            set
            {
                _TextBox1 = value;
            }
        }

        internal virtual Button Button1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Button1;
            }
            [DebuggerNonUserCode()]
            set
            {
                // Detaching from the old button and attaching to the new one keeps exactly one
                // Button1_Click subscription, even if another Button is assigned to Button1 later.
                if (_Button1 != null)
                {
                    _Button1.Click -= Button1_Click;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += Button1_Click;
                }
            }
        }

        internal virtual Button Button2
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Button2;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Button2 = value;
            }
        }

        public Form2()
        {
            VisibleChanged += Form2_VisibleChanged;
            InitializeComponent();
        }

        [AccessedThroughProperty("Label1")]
        private Label _Label1;

        [AccessedThroughProperty("TextBox1")]
        private TextBox _TextBox1;

        [AccessedThroughProperty("Button1")]
        private Button _Button1;

        [AccessedThroughProperty("Button2")]
        private Button _Button2;

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            Label1 = new System.Windows.Forms.Label();
            TextBox1 = new System.Windows.Forms.TextBox();
            Button1 = new System.Windows.Forms.Button();
            Button2 = new System.Windows.Forms.Button();
            SuspendLayout();
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(12, 15);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(55, 12);
            Label1.TabIndex = 0;
            Label1.Text = "表示速度";
            // 
            // TextBox1
            // 
            TextBox1.Location = new System.Drawing.Point(80, 12);
            TextBox1.MaxLength = 3;
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new System.Drawing.Size(35, 19);
            TextBox1.TabIndex = 1;
            // 
            // Button1
            // 
            Button1.DialogResult = System.Windows.Forms.DialogResult.OK;
            Button1.Location = new System.Drawing.Point(12, 45);
            Button1.Name = "Button1";
            Button1.Size = new System.Drawing.Size(75, 23);
            Button1.TabIndex = 2;
            Button1.Text = "OK";
            // 
            // Button2
            // 
            Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            Button2.Location = new System.Drawing.Point(93, 45);
            Button2.Name = "Button2";
            Button2.Size = new System.Drawing.Size(75, 23);
            Button2.TabIndex = 3;
            Button2.Text = "キャンセル";
            // 
            // Form2
            // 
            AcceptButton = Button1;
            CancelButton = Button2;
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 12.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(180, 80);
            Controls.Add(Button2);
            Controls.Add(Button1);
            Controls.Add(TextBox1);
            Controls.Add(Label1);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "Form2";
            ShowInTaskbar = false;
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            Text = "速度の設定";
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// The dialog is hidden, not disposed, when it closes, so each opening shows the speed
        /// now in force.
        /// </summary>
        private void Form2_VisibleChanged(object sender, EventArgs e)
        {
            // VisibleChanged also fires when the dialog hides, and Visible is false then, so
            // closing the dialog never overwrites its box.
            if (Visible)
                TextBox1.Text = My.MyProject.Forms.Form1.TextBox1.Text;
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            // The text is copied without any check here, but MaxLength limits it to three
            // characters; Form1's box then clamps it, so typing "999" ends as "300" in Form1.
            // Button1's DialogResult of OK closes the dialog after the click.
            My.MyProject.Forms.Form1.TextBox1.Text = TextBox1.Text;
        }
    }
}
