namespace LD_CALIB
{
    partial class formMain
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.SerialPort1 = new System.IO.Ports.SerialPort(this.components);
            this.lbSTEP = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            // lbSTEP
            //
            this.lbSTEP.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbSTEP.Name = "lbSTEP";
            this.lbSTEP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            // formMain
            //
            this.ClientSize = new System.Drawing.Size(320, 80);
            this.Controls.Add(this.lbSTEP);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "LD_CALIB";
            this.Shown += new System.EventHandler(this.formMain_Shown);
            this.ResumeLayout(false);
        }

        internal System.IO.Ports.SerialPort SerialPort1;
        internal System.Windows.Forms.Label lbSTEP;
    }
}
