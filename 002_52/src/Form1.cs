/*
 * Shows a bitmap animation in a picture box, one frame per timer tick, and lets the user set the
 * tick interval. The start and stop toolbar buttons turn the timer on or off and swap which of the
 * two can be clicked; the exit menu item and the third toolbar button close the form, and the
 * settings menu item opens Form2 modally. The speed text box and the horizontal scroll bar mirror
 * each other: editing the text checks and clamps it, then writes the scroll bar value and the
 * timer interval, while moving the scroll bar writes the text back, so every speed change passes
 * through TextBox1_TextChanged. Each control property rewires its event handlers when it is
 * assigned, so InitializeComponent hooks every handler as it creates the controls.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace レッスン5_2
{
    public class Form1 : System.Windows.Forms.Form
    {

        internal virtual MenuStrip MenuStrip1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _MenuStrip1;
            }
            [DebuggerNonUserCode()]
            set
            {
                _MenuStrip1 = value;
            }
        }

        internal virtual ToolStripMenuItem ファイルFToolStripMenuItem
        {
            [DebuggerNonUserCode()]
            get
            {
                return _ファイルFToolStripMenuItem;
            }
            [DebuggerNonUserCode()]
            set
            {
                _ファイルFToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem 終了XToolStripMenuItem
        {
            [DebuggerNonUserCode()]
            get
            {
                return _終了XToolStripMenuItem;
            }
            [DebuggerNonUserCode()]
            set
            {
                // Unhooking the old instance before storing the new one stops a replaced item from
                // still calling the handler; assigning null leaves nothing hooked.
                if (_終了XToolStripMenuItem != null)
                {
                    _終了XToolStripMenuItem.Click -= 終了XToolStripMenuItem_Click;
                }

                _終了XToolStripMenuItem = value;
                if (_終了XToolStripMenuItem != null)
                {
                    _終了XToolStripMenuItem.Click += 終了XToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStripMenuItem 速度SToolStripMenuItem
        {
            [DebuggerNonUserCode()]
            get
            {
                return _速度SToolStripMenuItem;
            }
            [DebuggerNonUserCode()]
            set
            {
                _速度SToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem 設定ToolStripMenuItem
        {
            [DebuggerNonUserCode()]
            get
            {
                return _設定ToolStripMenuItem;
            }
            [DebuggerNonUserCode()]
            set
            {
                if (_設定ToolStripMenuItem != null)
                {
                    _設定ToolStripMenuItem.Click -= 設定ToolStripMenuItem_Click;
                }

                _設定ToolStripMenuItem = value;
                if (_設定ToolStripMenuItem != null)
                {
                    _設定ToolStripMenuItem.Click += 設定ToolStripMenuItem_Click;
                }
            }
        }

        internal virtual ToolStrip ToolStrip1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _ToolStrip1;
            }
            [DebuggerNonUserCode()]
            set
            {
                _ToolStrip1 = value;
            }
        }

        internal virtual ToolStripButton ToolStripButton1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _ToolStripButton1;
            }
            [DebuggerNonUserCode()]
            set
            {
                if (_ToolStripButton1 != null)
                {
                    _ToolStripButton1.Click -= ToolStripButton1_Click;
                }

                _ToolStripButton1 = value;
                if (_ToolStripButton1 != null)
                {
                    _ToolStripButton1.Click += ToolStripButton1_Click;
                }
            }
        }

        internal virtual ToolStripButton ToolStripButton2
        {
            [DebuggerNonUserCode()]
            get
            {
                return _ToolStripButton2;
            }
            [DebuggerNonUserCode()]
            set
            {
                if (_ToolStripButton2 != null)
                {
                    _ToolStripButton2.Click -= ToolStripButton2_Click;
                }

                _ToolStripButton2 = value;
                if (_ToolStripButton2 != null)
                {
                    _ToolStripButton2.Click += ToolStripButton2_Click;
                }
            }
        }

        internal virtual ToolStripButton ToolStripButton3
        {
            [DebuggerNonUserCode()]
            get
            {
                return _ToolStripButton3;
            }
            [DebuggerNonUserCode()]
            set
            {
                if (_ToolStripButton3 != null)
                {
                    _ToolStripButton3.Click -= ToolStripButton3_Click;
                }

                _ToolStripButton3 = value;
                if (_ToolStripButton3 != null)
                {
                    _ToolStripButton3.Click += ToolStripButton3_Click;
                }
            }
        }

        internal virtual PictureBox PictureBox1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _PictureBox1;
            }
            [DebuggerNonUserCode()]
            set
            {
                _PictureBox1 = value;
            }
        }

        internal virtual Timer Timer1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Timer1;
            }
            [DebuggerNonUserCode()]
            set
            {
                // The timer created in InitializeComponent is owned by components, so Dispose
                // releases it along with the tooltip.
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= Timer1_Tick;
                }

                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += Timer1_Tick;
                }
            }
        }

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
                if (_TextBox1 != null)
                {
                    _TextBox1.TextChanged -= TextBox1_TextChanged;
                }

                _TextBox1 = value;
                // The handler is hooked as soon as the control is assigned, before
                // InitializeComponent sets Text to "100", so TextBox1_TextChanged already runs
                // during construction.
                if (_TextBox1 != null)
                {
                    _TextBox1.TextChanged += TextBox1_TextChanged;
                }
            }
        }

        internal virtual ToolTip ToolTip1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _ToolTip1;
            }
            [DebuggerNonUserCode()]
            set
            {
                _ToolTip1 = value;
            }
        }

        internal virtual HScrollBar HScrollBar1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _HScrollBar1;
            }
            [DebuggerNonUserCode()]
            set
            {
                if (_HScrollBar1 != null)
                {
                    // Both events are unhooked and rehooked together because both handlers write
                    // the same text box.
                    _HScrollBar1.ValueChanged -= HScrollBar1_ValueChanged;
                    _HScrollBar1.Scroll -= HScrollBar1_Scroll;
                }

                _HScrollBar1 = value;
                if (_HScrollBar1 != null)
                {
                    _HScrollBar1.ValueChanged += HScrollBar1_ValueChanged;
                    _HScrollBar1.Scroll += HScrollBar1_Scroll;
                }
            }
        }

        public Form1()
        {
            // Form1_Load runs once, when the form is first loaded, after construction has
            // finished.
            Load += Form1_Load;
            // Set before InitializeComponent so the first tick loads frame 1.
            ImgNo = 1;
            // The TextChanged pass fired in here clamps against the scroll bar's default range,
            // because Minimum and Maximum are assigned later; that range still admits 100.
            InitializeComponent();
        }

        // フォーム上のコンポーネントを使って後処理を行うために
        // Dispose はオーバーライドして残します。
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // components holds only the timer and tooltip; the other controls are released
                // through the form's Controls collection by base.Dispose, which the finally runs
                // even if this throws.
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // 必要なデザイナー変数です。

        private IContainer components;
        [AccessedThroughProperty("MenuStrip1")]
        private MenuStrip _MenuStrip1;

        [AccessedThroughProperty("ファイルFToolStripMenuItem")]
        private ToolStripMenuItem _ファイルFToolStripMenuItem;

        [AccessedThroughProperty("終了XToolStripMenuItem")]
        private ToolStripMenuItem _終了XToolStripMenuItem;

        [AccessedThroughProperty("速度SToolStripMenuItem")]
        private ToolStripMenuItem _速度SToolStripMenuItem;

        [AccessedThroughProperty("設定ToolStripMenuItem")]
        private ToolStripMenuItem _設定ToolStripMenuItem;

        [AccessedThroughProperty("ToolStrip1")]
        private ToolStrip _ToolStrip1;

        [AccessedThroughProperty("ToolStripButton1")]
        private ToolStripButton _ToolStripButton1;

        [AccessedThroughProperty("ToolStripButton2")]
        private ToolStripButton _ToolStripButton2;

        [AccessedThroughProperty("ToolStripButton3")]
        private ToolStripButton _ToolStripButton3;

        [AccessedThroughProperty("PictureBox1")]
        private PictureBox _PictureBox1;

        [AccessedThroughProperty("Timer1")]
        private Timer _Timer1;

        [AccessedThroughProperty("Label1")]
        private Label _Label1;

        [AccessedThroughProperty("TextBox1")]
        private TextBox _TextBox1;

        [AccessedThroughProperty("ToolTip1")]
        private ToolTip _ToolTip1;

        [AccessedThroughProperty("HScrollBar1")]
        private HScrollBar _HScrollBar1;

        // メモ : 以下のプロシージャはウィンドウ フォーム デザイナで必要です。
        // 変更するには、ウィンドウ フォーム デザイナを使用してください。  
        // コード エディタは使わないでください。
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            MenuStrip1 = new System.Windows.Forms.MenuStrip();
            ファイルFToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            終了XToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            速度SToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            設定ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ToolStrip1 = new System.Windows.Forms.ToolStrip();
            ToolStripButton1 = new System.Windows.Forms.ToolStripButton();
            ToolStripButton2 = new System.Windows.Forms.ToolStripButton();
            ToolStripButton3 = new System.Windows.Forms.ToolStripButton();
            PictureBox1 = new System.Windows.Forms.PictureBox();
            Timer1 = new System.Windows.Forms.Timer(components);
            Label1 = new System.Windows.Forms.Label();
            TextBox1 = new System.Windows.Forms.TextBox();
            ToolTip1 = new System.Windows.Forms.ToolTip(components);
            HScrollBar1 = new System.Windows.Forms.HScrollBar();
            MenuStrip1.SuspendLayout();
            ToolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
            SuspendLayout();
            // 
            // MenuStrip1
            // 
            MenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { ファイルFToolStripMenuItem, 速度SToolStripMenuItem });
            MenuStrip1.Location = new System.Drawing.Point(0, 0);
            MenuStrip1.Name = "MenuStrip1";
            MenuStrip1.Size = new System.Drawing.Size(335, 26);
            MenuStrip1.TabIndex = 0;
            MenuStrip1.Text = "MenuStrip1";
            // 
            // ファイルFToolStripMenuItem
            // 
            ファイルFToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { 終了XToolStripMenuItem });
            ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem";
            ファイルFToolStripMenuItem.Size = new System.Drawing.Size(85, 22);
            ファイルFToolStripMenuItem.Text = "ファイル(&F)";
            // 
            // 終了XToolStripMenuItem
            // 
            終了XToolStripMenuItem.Name = "終了XToolStripMenuItem";
            終了XToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            終了XToolStripMenuItem.Text = "終了(&X)";
            // 
            // 速度SToolStripMenuItem
            // 
            速度SToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { 設定ToolStripMenuItem });
            速度SToolStripMenuItem.Name = "速度SToolStripMenuItem";
            速度SToolStripMenuItem.ShortcutKeys = Keys.S | Keys.Control;
            速度SToolStripMenuItem.Size = new System.Drawing.Size(62, 22);
            速度SToolStripMenuItem.Text = "速度(&S)";
            // 
            // 設定ToolStripMenuItem
            // 
            設定ToolStripMenuItem.Name = "設定ToolStripMenuItem";
            設定ToolStripMenuItem.ShortcutKeys = Keys.S | Keys.Control;
            設定ToolStripMenuItem.Size = new System.Drawing.Size(159, 22);
            設定ToolStripMenuItem.Text = "設定...";
            // 
            // ToolStrip1
            // 
            ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { ToolStripButton1, ToolStripButton2, ToolStripButton3 });
            ToolStrip1.Location = new System.Drawing.Point(0, 26);
            ToolStrip1.Name = "ToolStrip1";
            ToolStrip1.Size = new System.Drawing.Size(335, 25);
            ToolStrip1.TabIndex = 1;
            ToolStrip1.Text = "ToolStrip1";
            // 
            // ToolStripButton1
            // 
            ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ToolStripButton1.Image = (System.Drawing.Image)resources.GetObject("ToolStripButton1.Image");
            ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            ToolStripButton1.Name = "ToolStripButton1";
            ToolStripButton1.Size = new System.Drawing.Size(23, 22);
            ToolStripButton1.Text = "ToolStripButton1";
            ToolStripButton1.ToolTipText = "アニメーションの停止";
            // 
            // ToolStripButton2
            // 
            ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ToolStripButton2.Image = (System.Drawing.Image)resources.GetObject("ToolStripButton2.Image");
            ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta;
            ToolStripButton2.Name = "ToolStripButton2";
            ToolStripButton2.Size = new System.Drawing.Size(23, 22);
            ToolStripButton2.Text = "ToolStripButton2";
            ToolStripButton2.ToolTipText = "アニメーションの開始";
            // 
            // ToolStripButton3
            // 
            ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            ToolStripButton3.Image = (System.Drawing.Image)resources.GetObject("ToolStripButton3.Image");
            ToolStripButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta;
            ToolStripButton3.Name = "ToolStripButton3";
            ToolStripButton3.Size = new System.Drawing.Size(23, 22);
            ToolStripButton3.Text = "ToolStripButton3";
            ToolStripButton3.ToolTipText = "プログラムの終了";
            // 
            // PictureBox1
            // 
            PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            PictureBox1.Image = (System.Drawing.Image)resources.GetObject("PictureBox1.Image");
            PictureBox1.Location = new System.Drawing.Point(20, 68);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new System.Drawing.Size(143, 123);
            PictureBox1.TabIndex = 2;
            PictureBox1.TabStop = false;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            Label1.Location = new System.Drawing.Point(180, 126);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(55, 14);
            Label1.TabIndex = 3;
            Label1.Text = "表示速度";
            // 
            // TextBox1
            // 
            TextBox1.Location = new System.Drawing.Point(181, 160);
            TextBox1.MaxLength = 3;
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new System.Drawing.Size(35, 19);
            TextBox1.TabIndex = 4;
            TextBox1.Text = "100";
            ToolTip1.SetToolTip(TextBox1, "表示速度の設定");
            // 
            // HScrollBar1
            // 
            HScrollBar1.LargeChange = 50;
            HScrollBar1.Location = new System.Drawing.Point(219, 160);
            HScrollBar1.Maximum = 300;
            HScrollBar1.Minimum = 1;
            HScrollBar1.Name = "HScrollBar1";
            HScrollBar1.Size = new System.Drawing.Size(107, 19);
            HScrollBar1.SmallChange = 5;
            HScrollBar1.TabIndex = 5;
            ToolTip1.SetToolTip(HScrollBar1, "表示速度の設定");
            HScrollBar1.Value = 100;
            // 
            // Form1
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 12.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(335, 212);
            Controls.Add(HScrollBar1);
            Controls.Add(TextBox1);
            Controls.Add(Label1);
            Controls.Add(PictureBox1);
            Controls.Add(ToolStrip1);
            Controls.Add(MenuStrip1);
            MainMenuStrip = MenuStrip1;
            Name = "Form1";
            Text = "アニメーション";
            MenuStrip1.ResumeLayout(false);
            MenuStrip1.PerformLayout();
            ToolStrip1.ResumeLayout(false);
            ToolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            // Overrides whatever interval the construction-time TextChanged set; it matches the
            // initial text "100", in milliseconds.
            Timer1.Interval = 100;
            // The timer starts disabled, so only the start button is usable at first.
            ToolStripButton1.Enabled = false;
        }

        private void 終了XToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Same result as the third toolbar button.
            this.Close();
        }

        private void 設定ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // ShowDialog blocks here until that form closes; the animation timer keeps ticking
            // meanwhile, because the modal loop still dispatches timer messages.
            My.MyProject.Forms.Form2.ShowDialog();
        }

        private void ToolStripButton2_Click(object sender, EventArgs e)
        {
            // The first tick comes one Interval after this, not immediately, so the current
            // picture stays up until then.
            Timer1.Enabled = true;
            ToolStripButton2.Enabled = false;
            ToolStripButton1.Enabled = true;
        }

        private void ToolStripButton1_Click(object sender, EventArgs e)
        {
            // Also called from Timer1_Tick when a frame file is missing, so the buttons end up in
            // the same state as a manual stop.
            Timer1.Enabled = false;
            ToolStripButton2.Enabled = true;
            ToolStripButton1.Enabled = false;
        }

        /// <summary>
        /// Each tick loads ANIME&lt;n&gt;.BMP from the current working directory, with n running 1
        /// to 20 and then back to 1. The file name is built before the wrap, so frame 20 is still
        /// shown; ImgNo is then reset to 0 and the increment after loading makes it 1. A missing
        /// file stops the animation as Stop does and says so once; the next start goes on with the
        /// frame after it.
        /// </summary>
        private void Timer1_Tick(object sender, EventArgs e)
        {
            string n_string = "ANIME" + ImgNo + ".BMP";
            if (ImgNo == 20)
                ImgNo = 0;
            // Every tick replaces the image with a newly loaded Bitmap and disposes the previous one.
            Image previous = PictureBox1.Image;
            try
            {
                PictureBox1.Image = Image.FromFile(n_string);
                // Disposing only after the new load succeeds keeps a valid image on screen when
                // loading fails; the first tick disposes the designer's initial image.
                previous?.Dispose();
            }
            catch (System.IO.FileNotFoundException)
            {
                // The timer is stopped before MessageBox.Show because the message box runs its own
                // message loop, in which further ticks would otherwise open more boxes.
                ToolStripButton1_Click(sender, e);
                MessageBox.Show(n_string + " が見つかりません", "Caution", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            // Runs on failure too, which is why a restart skips the missing frame.
            ImgNo += 1;
        }

        /// <summary>
        /// Between ticks this is always the next frame to load, from 1 to 20.
        /// </summary>
        private int ImgNo;

        private void ToolStripButton3_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void TextBox1_TextChanged(object sender, EventArgs e)
        {
            // 入力チェック
            if (TextBox1.Text == "" || TextBox1.Text == "0" || !Information.IsNumeric(TextBox1.Text))
            {
                // Empty text, a literal "0" and anything IsNumeric rejects all land here; text
                // such as "00" passes and is clamped up to 1 below.
                MessageBox.Show("数値を入力してください", "Caution", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                // If the value was not already 1, ValueChanged writes "1" into the box, which
                // re-enters this handler as valid input and sets the interval to 1; if it was
                // already 1, the bad text stays and the interval does not change.
                HScrollBar1.Value = HScrollBar1.Minimum;
            }
            else
            {
                // Clamping to the scroll bar's own limits keeps the Value assignment from
                // throwing; with the limits 1 and 300, "500" gives Min(Max(500, 1), 300) = 300 and
                // "-5" gives 1.
                int speed = Math.Min(Math.Max(Conversions.ToInteger(TextBox1.Text), HScrollBar1.Minimum), HScrollBar1.Maximum);
                // A changed value raises ValueChanged, which writes the clamped number back into
                // the box, so "500" becomes "300"; that second pass finds the value unchanged and
                // stops there.
                HScrollBar1.Value = speed;
                // Interval is in milliseconds, so a larger number means a slower animation.
                Timer1.Interval = speed;
            }
        }

        /// <summary>
        /// Dragging or clicking the bar reaches at most Maximum − LargeChange + 1 = 300 − 50 + 1 =
        /// 251; only typed input can reach 300.
        /// </summary>
        private void HScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            // Writing the text re-enters TextBox1_TextChanged, which assigns the same number back
            // to Value, so no further ValueChanged follows.
            TextBox1.Text = HScrollBar1.Value.ToString();
        }

        private void HScrollBar1_ValueChanged(object sender, EventArgs e)
        {
            // Also reached from the programmatic Value assignments in TextBox1_TextChanged, which
            // is what copies a clamped or reset number back into the text box.
            TextBox1.Text = HScrollBar1.Value.ToString();
        }
    }
}
