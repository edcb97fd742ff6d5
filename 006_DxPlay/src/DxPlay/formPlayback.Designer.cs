namespace DxPlay
{
    partial class formPlayback
    {
        /// <summary>
        /// Variable nécessaire au concepteur.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Nettoyage des ressources utilisées.
        /// </summary>
        /// <param name="disposing">true si les ressources managées doivent être supprimées ; sinon, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Code généré par le Concepteur Windows Form

        /// <summary>
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        private void InitializeComponent()
        {
            this.pictureBoxPreview = new System.Windows.Forms.PictureBox();
            this.btnOpen = new System.Windows.Forms.Button();
            this.btnSnap = new System.Windows.Forms.Button();
            this.btnPause = new System.Windows.Forms.Button();
            this.btnStart = new System.Windows.Forms.Button();
            this.trackClipPosition = new System.Windows.Forms.TrackBar();
            this.editFileName = new System.Windows.Forms.TextBox();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.lblClipDuration = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.txtClipDuration = new System.Windows.Forms.Label();
            this.txtVideoSize = new System.Windows.Forms.Label();
            this.lblClipPosition = new System.Windows.Forms.Label();
            this.txtClipPosition = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPreview)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackClipPosition)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pictureBoxPreview
            // 
            this.pictureBoxPreview.BackColor = System.Drawing.Color.Black;
            this.pictureBoxPreview.BackgroundImage = global::DxPlay.Properties.Resources.checkers2;
            this.pictureBoxPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxPreview.Location = new System.Drawing.Point(22, 45);
            this.pictureBoxPreview.Name = "pictureBoxPreview";
            this.pictureBoxPreview.Size = new System.Drawing.Size(507, 281);
            this.pictureBoxPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBoxPreview.TabIndex = 37;
            this.pictureBoxPreview.TabStop = false;
            // 
            // btnOpen
            // 
            this.btnOpen.Location = new System.Drawing.Point(465, 2);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(64, 28);
            this.btnOpen.TabIndex = 41;
            this.btnOpen.Text = "Browse";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // btnSnap
            // 
            this.btnSnap.Enabled = false;
            this.btnSnap.Location = new System.Drawing.Point(273, 407);
            this.btnSnap.Name = "btnSnap";
            this.btnSnap.Size = new System.Drawing.Size(56, 28);
            this.btnSnap.TabIndex = 40;
            this.btnSnap.Text = "Snap";
            // 
            // btnPause
            // 
            this.btnPause.Enabled = false;
            this.btnPause.Location = new System.Drawing.Point(211, 407);
            this.btnPause.Name = "btnPause";
            this.btnPause.Size = new System.Drawing.Size(56, 28);
            this.btnPause.TabIndex = 39;
            this.btnPause.Text = "Pause";
            this.btnPause.Click += new System.EventHandler(this.btnPause_Click);
            // 
            // btnStart
            // 
            this.btnStart.Location = new System.Drawing.Point(141, 407);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new System.Drawing.Size(64, 28);
            this.btnStart.TabIndex = 38;
            this.btnStart.Text = "Start";
            this.btnStart.Click += new System.EventHandler(this.btnStart_Click);
            // 
            // trackClipPosition
            // 
            this.trackClipPosition.Location = new System.Drawing.Point(22, 342);
            this.trackClipPosition.Name = "trackClipPosition";
            this.trackClipPosition.Size = new System.Drawing.Size(507, 42);
            this.trackClipPosition.TabIndex = 42;
            this.trackClipPosition.Scroll += new System.EventHandler(this.trackClipPosition_Scroll);
            // 
            // editFileName
            // 
            this.editFileName.Location = new System.Drawing.Point(14, 10);
            this.editFileName.Name = "editFileName";
            this.editFileName.Size = new System.Drawing.Size(445, 20);
            this.editFileName.TabIndex = 43;
            this.editFileName.Text = "D:\\Clips\\Alpha\\1920x1080_comp.avi";
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // lblClipDuration
            // 
            this.lblClipDuration.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.lblClipDuration.AutoSize = true;
            this.lblClipDuration.Location = new System.Drawing.Point(46, 62);
            this.lblClipDuration.Name = "lblClipDuration";
            this.lblClipDuration.Size = new System.Drawing.Size(47, 13);
            this.lblClipDuration.TabIndex = 44;
            this.lblClipDuration.Text = "Duration";
            this.lblClipDuration.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.28692F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.71308F));
            this.tableLayoutPanel1.Controls.Add(this.txtClipPosition, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.lblClipPosition, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.txtVideoSize, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.lblClipDuration, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.txtClipDuration, 1, 1);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(535, 45);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(267, 128);
            this.tableLayoutPanel1.TabIndex = 45;
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(34, 10);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(59, 26);
            this.label1.TabIndex = 45;
            this.label1.Text = "Frame Size (WxH)";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtClipDuration
            // 
            this.txtClipDuration.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.txtClipDuration.AutoSize = true;
            this.txtClipDuration.Location = new System.Drawing.Point(99, 62);
            this.txtClipDuration.Name = "txtClipDuration";
            this.txtClipDuration.Size = new System.Drawing.Size(13, 13);
            this.txtClipDuration.TabIndex = 46;
            this.txtClipDuration.Text = "0";
            this.txtClipDuration.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtVideoSize
            // 
            this.txtVideoSize.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.txtVideoSize.AutoSize = true;
            this.txtVideoSize.Location = new System.Drawing.Point(99, 16);
            this.txtVideoSize.Name = "txtVideoSize";
            this.txtVideoSize.Size = new System.Drawing.Size(37, 13);
            this.txtVideoSize.TabIndex = 47;
            this.txtVideoSize.Text = "W x H";
            this.txtVideoSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblClipPosition
            // 
            this.lblClipPosition.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.lblClipPosition.AutoSize = true;
            this.lblClipPosition.Location = new System.Drawing.Point(49, 103);
            this.lblClipPosition.Name = "lblClipPosition";
            this.lblClipPosition.Size = new System.Drawing.Size(44, 13);
            this.lblClipPosition.TabIndex = 48;
            this.lblClipPosition.Text = "Position";
            this.lblClipPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtClipPosition
            // 
            this.txtClipPosition.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.txtClipPosition.AutoSize = true;
            this.txtClipPosition.Location = new System.Drawing.Point(99, 103);
            this.txtClipPosition.Name = "txtClipPosition";
            this.txtClipPosition.Size = new System.Drawing.Size(13, 13);
            this.txtClipPosition.TabIndex = 49;
            this.txtClipPosition.Text = "0";
            this.txtClipPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // formPlayback
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(814, 545);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.editFileName);
            this.Controls.Add(this.trackClipPosition);
            this.Controls.Add(this.btnOpen);
            this.Controls.Add(this.btnSnap);
            this.Controls.Add(this.btnPause);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.pictureBoxPreview);
            this.Name = "formPlayback";
            this.Text = "formPlayback";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPlayback_FormClosing);
            this.Load += new System.EventHandler(this.formPlayback_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxPreview)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackClipPosition)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.PictureBox pictureBoxPreview;
        private System.Windows.Forms.Button btnOpen;
        private System.Windows.Forms.Button btnSnap;
        private System.Windows.Forms.Button btnPause;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.TrackBar trackClipPosition;
        private System.Windows.Forms.TextBox editFileName;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.Label lblClipDuration;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label txtClipDuration;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label txtVideoSize;
        private System.Windows.Forms.Label lblClipPosition;
        private System.Windows.Forms.Label txtClipPosition;
    }
}
