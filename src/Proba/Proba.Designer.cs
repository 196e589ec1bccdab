namespace Pacientes
{
    public partial class Proba : System.Windows.Forms.Form
    {
        // Form overrides dispose to clean up the component list.

        private System.ComponentModel.IContainer components;

        [System.Diagnostics.DebuggerStepThrough()]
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

        // Required by the Windows Form Designer

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            DataGridView1 = new System.Windows.Forms.DataGridView();
            Button1 = new System.Windows.Forms.Button();
            TBMese = new System.Windows.Forms.TextBox();
            Label1 = new System.Windows.Forms.Label();
            TBDias = new System.Windows.Forms.TextBox();
            Label3 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)DataGridView1).BeginInit();
            SuspendLayout();
            // 
            // DataGridView1
            // 
            DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DataGridView1.Location = new System.Drawing.Point(11, 80);
            DataGridView1.Margin = new System.Windows.Forms.Padding(2);
            DataGridView1.Name = "DataGridView1";
            DataGridView1.RowTemplate.Height = 28;
            DataGridView1.Size = new System.Drawing.Size(434, 222);
            DataGridView1.TabIndex = 0;
            // 
            // Button1
            // 
            Button1.Location = new System.Drawing.Point(322, 27);
            Button1.Margin = new System.Windows.Forms.Padding(2);
            Button1.Name = "Button1";
            Button1.Size = new System.Drawing.Size(123, 29);
            Button1.TabIndex = 4;
            Button1.Text = "Button1";
            Button1.UseVisualStyleBackColor = true;
            // 
            // TBMese
            // 
            TBMese.Location = new System.Drawing.Point(60, 32);
            TBMese.Name = "TBMese";
            TBMese.Size = new System.Drawing.Size(100, 20);
            TBMese.TabIndex = 5;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(21, 38);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(33, 13);
            Label1.TabIndex = 6;
            Label1.Text = "Mese";
            // 
            // TBDias
            // 
            TBDias.Location = new System.Drawing.Point(185, 31);
            TBDias.Name = "TBDias";
            TBDias.Size = new System.Drawing.Size(100, 20);
            TBDias.TabIndex = 5;
            // 
            // Label3
            // 
            Label3.AutoSize = true;
            Label3.Location = new System.Drawing.Point(182, 15);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(85, 13);
            Label3.TabIndex = 6;
            Label3.Text = "Resultado (días)";
            // 
            // Proba
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(471, 323);
            Controls.Add(Label3);
            Controls.Add(Label1);
            Controls.Add(TBDias);
            Controls.Add(TBMese);
            Controls.Add(Button1);
            Controls.Add(DataGridView1);
            Margin = new System.Windows.Forms.Padding(2);
            Name = "Proba";
            Text = "Form1";
            ((System.ComponentModel.ISupportInitialize)DataGridView1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual System.Windows.Forms.DataGridView DataGridView1 { get; set; }
        internal virtual System.Windows.Forms.Button Button1 { get; set; }

        internal virtual System.Windows.Forms.TextBox TBMese { get; set; }
        internal virtual System.Windows.Forms.Label Label1 { get; set; }
        internal virtual System.Windows.Forms.TextBox TBDias { get; set; }

        internal virtual System.Windows.Forms.Label Label3 { get; set; }
    }
}
