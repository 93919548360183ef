namespace VideoConverter.WinForms
{
    partial class VideoConverter
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(VideoConverter));
            this.mOutputTextBox = new System.Windows.Forms.TextBox();
            this.mSelectFilesButton = new System.Windows.Forms.Button();
            this.mTitleLabel = new System.Windows.Forms.Label();
            this.mCurrentFileLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
			//
			// mOutputTextBox
			//
            this.mOutputTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.mOutputTextBox.Location = new System.Drawing.Point(12, 67);
            this.mOutputTextBox.Multiline = true;
            this.mOutputTextBox.Name = "mOutputTextBox";
            this.mOutputTextBox.ReadOnly = true;
            this.mOutputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.mOutputTextBox.Size = new System.Drawing.Size(556, 169);
            this.mOutputTextBox.TabIndex = 0;
			//
			// mSelectFilesButton
			//
            this.mSelectFilesButton.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.mSelectFilesButton.Location = new System.Drawing.Point(12, 12);
            this.mSelectFilesButton.Name = "mSelectFilesButton";
            this.mSelectFilesButton.Size = new System.Drawing.Size(177, 49);
            this.mSelectFilesButton.TabIndex = 1;
            this.mSelectFilesButton.Text = "Select video file(s)";
            this.mSelectFilesButton.UseVisualStyleBackColor = true;
            this.mSelectFilesButton.Click += new System.EventHandler(this.mSelectFilesButton_Click);
			//
			// mTitleLabel
			//
            this.mTitleLabel.AutoSize = true;
            this.mTitleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.mTitleLabel.Location = new System.Drawing.Point(210, 12);
            this.mTitleLabel.Name = "mTitleLabel";
            this.mTitleLabel.Size = new System.Drawing.Size(183, 20);
            this.mTitleLabel.TabIndex = 2;
            this.mTitleLabel.Text = "Convert video to .mp4";
			//
			// mCurrentFileLabel
			//
            this.mCurrentFileLabel.Location = new System.Drawing.Point(211, 44);
            this.mCurrentFileLabel.Name = "mCurrentFileLabel";
            this.mCurrentFileLabel.Size = new System.Drawing.Size(350, 13);
            this.mCurrentFileLabel.TabIndex = 3;
			//
			// VideoConverter
			//
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(580, 248);
            this.Controls.Add(this.mCurrentFileLabel);
            this.Controls.Add(this.mTitleLabel);
            this.Controls.Add(this.mSelectFilesButton);
            this.Controls.Add(this.mOutputTextBox);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "VideoConverter";
            this.Text = "Video to mp4";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.VideoConverter_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox mOutputTextBox;
        private System.Windows.Forms.Button mSelectFilesButton;
        private System.Windows.Forms.Label mTitleLabel;
        private System.Windows.Forms.Label mCurrentFileLabel;
    }
}
