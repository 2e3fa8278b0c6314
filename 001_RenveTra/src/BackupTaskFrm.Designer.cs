namespace RenveTra
{
    partial class BackupTaskFrm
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BackupTaskFrm));
            this.chklDays = new System.Windows.Forms.CheckedListBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.dudHours = new System.Windows.Forms.DomainUpDown();
            this.dudMinutes = new System.Windows.Forms.DomainUpDown();
            this.label3 = new System.Windows.Forms.Label();
            this.nudWeeks = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.btnSetBackupTask = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.btnBrowserFolder = new System.Windows.Forms.Button();
            this.txtPath = new System.Windows.Forms.TextBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.lblStatus = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.txtUser = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.chkCreateUser = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeeks)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // chklDays
            // 
            this.chklDays.FormattingEnabled = true;
            this.chklDays.Items.AddRange(new object[] {
            "Segunda-Feira",
            "Terça-Feira",
            "Quarta-Feira",
            "Quinta-Feira",
            "Sexta-Feira",
            "Sábado",
            "Domingo"});
            this.chklDays.Location = new System.Drawing.Point(51, 270);
            this.chklDays.Name = "chklDays";
            this.chklDays.Size = new System.Drawing.Size(114, 109);
            this.chklDays.TabIndex = 15;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(48, 207);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(52, 13);
            this.label1.TabIndex = 8;
            this.label1.Text = "Iniciar às:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(145, 200);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(18, 25);
            this.label2.TabIndex = 10;
            this.label2.Text = ":";
            // 
            // dudHours
            // 
            this.dudHours.Items.Add("23");
            this.dudHours.Items.Add("22");
            this.dudHours.Items.Add("21");
            this.dudHours.Items.Add("20");
            this.dudHours.Items.Add("19");
            this.dudHours.Items.Add("18");
            this.dudHours.Items.Add("17");
            this.dudHours.Items.Add("16");
            this.dudHours.Items.Add("15");
            this.dudHours.Items.Add("14");
            this.dudHours.Items.Add("13");
            this.dudHours.Items.Add("12");
            this.dudHours.Items.Add("11");
            this.dudHours.Items.Add("10");
            this.dudHours.Items.Add("09");
            this.dudHours.Items.Add("08");
            this.dudHours.Items.Add("07");
            this.dudHours.Items.Add("06");
            this.dudHours.Items.Add("05");
            this.dudHours.Items.Add("04");
            this.dudHours.Items.Add("03");
            this.dudHours.Items.Add("02");
            this.dudHours.Items.Add("01");
            this.dudHours.Items.Add("00");
            this.dudHours.Location = new System.Drawing.Point(101, 205);
            this.dudHours.Name = "dudHours";
            this.dudHours.Size = new System.Drawing.Size(38, 20);
            this.dudHours.TabIndex = 9;
            this.dudHours.Text = "17";
            this.dudHours.Validating += new System.ComponentModel.CancelEventHandler(this.dudHours_Validating);
            // 
            // dudMinutes
            // 
            this.dudMinutes.Items.Add("59");
            this.dudMinutes.Items.Add("58");
            this.dudMinutes.Items.Add("57");
            this.dudMinutes.Items.Add("56");
            this.dudMinutes.Items.Add("55");
            this.dudMinutes.Items.Add("54");
            this.dudMinutes.Items.Add("53");
            this.dudMinutes.Items.Add("52");
            this.dudMinutes.Items.Add("51");
            this.dudMinutes.Items.Add("50");
            this.dudMinutes.Items.Add("49");
            this.dudMinutes.Items.Add("48");
            this.dudMinutes.Items.Add("47");
            this.dudMinutes.Items.Add("46");
            this.dudMinutes.Items.Add("45");
            this.dudMinutes.Items.Add("44");
            this.dudMinutes.Items.Add("43");
            this.dudMinutes.Items.Add("42");
            this.dudMinutes.Items.Add("41");
            this.dudMinutes.Items.Add("40");
            this.dudMinutes.Items.Add("39");
            this.dudMinutes.Items.Add("38");
            this.dudMinutes.Items.Add("37");
            this.dudMinutes.Items.Add("36");
            this.dudMinutes.Items.Add("35");
            this.dudMinutes.Items.Add("34");
            this.dudMinutes.Items.Add("33");
            this.dudMinutes.Items.Add("32");
            this.dudMinutes.Items.Add("31");
            this.dudMinutes.Items.Add("30");
            this.dudMinutes.Items.Add("29");
            this.dudMinutes.Items.Add("28");
            this.dudMinutes.Items.Add("27");
            this.dudMinutes.Items.Add("26");
            this.dudMinutes.Items.Add("25");
            this.dudMinutes.Items.Add("24");
            this.dudMinutes.Items.Add("23");
            this.dudMinutes.Items.Add("22");
            this.dudMinutes.Items.Add("21");
            this.dudMinutes.Items.Add("20");
            this.dudMinutes.Items.Add("19");
            this.dudMinutes.Items.Add("18");
            this.dudMinutes.Items.Add("17");
            this.dudMinutes.Items.Add("16");
            this.dudMinutes.Items.Add("15");
            this.dudMinutes.Items.Add("14");
            this.dudMinutes.Items.Add("13");
            this.dudMinutes.Items.Add("12");
            this.dudMinutes.Items.Add("11");
            this.dudMinutes.Items.Add("10");
            this.dudMinutes.Items.Add("09");
            this.dudMinutes.Items.Add("08");
            this.dudMinutes.Items.Add("07");
            this.dudMinutes.Items.Add("06");
            this.dudMinutes.Items.Add("05");
            this.dudMinutes.Items.Add("04");
            this.dudMinutes.Items.Add("03");
            this.dudMinutes.Items.Add("02");
            this.dudMinutes.Items.Add("01");
            this.dudMinutes.Items.Add("00");
            this.dudMinutes.Location = new System.Drawing.Point(169, 205);
            this.dudMinutes.Name = "dudMinutes";
            this.dudMinutes.Size = new System.Drawing.Size(38, 20);
            this.dudMinutes.TabIndex = 11;
            this.dudMinutes.Text = "00";
            this.dudMinutes.Validating += new System.ComponentModel.CancelEventHandler(this.dudMinutes_Validating);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(47, 242);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(80, 13);
            this.label3.TabIndex = 12;
            this.label3.Text = "Repetir a cada ";
            // 
            // nudWeeks
            // 
            this.nudWeeks.Location = new System.Drawing.Point(124, 240);
            this.nudWeeks.Maximum = new decimal(new int[] {
            52,
            0,
            0,
            0});
            this.nudWeeks.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudWeeks.Name = "nudWeeks";
            this.nudWeeks.Size = new System.Drawing.Size(41, 20);
            this.nudWeeks.TabIndex = 13;
            this.nudWeeks.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudWeeks.Validating += new System.ComponentModel.CancelEventHandler(this.nudWeeks_Validating);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(171, 242);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(75, 13);
            this.label4.TabIndex = 14;
            this.label4.Text = "semana(s) em:";
            // 
            // btnSetBackupTask
            // 
            this.btnSetBackupTask.Location = new System.Drawing.Point(52, 395);
            this.btnSetBackupTask.Name = "btnSetBackupTask";
            this.btnSetBackupTask.Size = new System.Drawing.Size(278, 35);
            this.btnSetBackupTask.TabIndex = 16;
            this.btnSetBackupTask.Text = "Agendar Backup";
            this.btnSetBackupTask.UseVisualStyleBackColor = true;
            this.btnSetBackupTask.Click += new System.EventHandler(this.btnSetBackupTask_Click);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(26, 28);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(342, 13);
            this.label5.TabIndex = 0;
            this.label5.Text = "Informe os dados e as condiçoes em que o Backup deve ser realizado:\r\n";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(48, 161);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(255, 13);
            this.label8.TabIndex = 5;
            this.label8.Text = "Selecione o local em que os Backups serão gerados";
            // 
            // btnBrowserFolder
            // 
            this.btnBrowserFolder.Location = new System.Drawing.Point(324, 177);
            this.btnBrowserFolder.Name = "btnBrowserFolder";
            this.btnBrowserFolder.Size = new System.Drawing.Size(26, 20);
            this.btnBrowserFolder.TabIndex = 7;
            this.btnBrowserFolder.Text = "...";
            this.btnBrowserFolder.UseVisualStyleBackColor = true;
            this.btnBrowserFolder.Click += new System.EventHandler(this.btnBrowserFolder_Click);
            this.btnBrowserFolder.Validating += new System.ComponentModel.CancelEventHandler(this.btnBrowserFolder_Validating);
            // 
            // txtPath
            // 
            this.txtPath.Enabled = false;
            this.txtPath.Location = new System.Drawing.Point(51, 177);
            this.txtPath.Name = "txtPath";
            this.txtPath.Size = new System.Drawing.Size(267, 20);
            this.txtPath.TabIndex = 6;
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(255, 451);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 18;
            this.btnClose.Text = "Fechar";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // lblStatus
            // 
            this.lblStatus.Location = new System.Drawing.Point(52, 433);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(278, 13);
            this.lblStatus.TabIndex = 17;
            this.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(48, 58);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(162, 13);
            this.label6.TabIndex = 1;
            this.label6.Text = "Usuário que executará o backup";
            // 
            // txtUser
            // 
            this.txtUser.Location = new System.Drawing.Point(51, 74);
            this.txtUser.Name = "txtUser";
            this.txtUser.Size = new System.Drawing.Size(268, 20);
            this.txtUser.TabIndex = 2;
            this.txtUser.Validating += new System.ComponentModel.CancelEventHandler(this.txtUser_Validating);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(48, 97);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(38, 13);
            this.label7.TabIndex = 3;
            this.label7.Text = "Senha";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(51, 113);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '•';
            this.txtPassword.Size = new System.Drawing.Size(268, 20);
            this.txtPassword.TabIndex = 4;
            this.txtPassword.Validated += new System.EventHandler(this.txtPassword_Validated);
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // chkCreateUser
            // 
            this.chkCreateUser.AutoSize = true;
            this.chkCreateUser.Location = new System.Drawing.Point(161, 139);
            this.chkCreateUser.Name = "chkCreateUser";
            this.chkCreateUser.Size = new System.Drawing.Size(162, 17);
            this.chkCreateUser.TabIndex = 19;
            this.chkCreateUser.Text = "Criar Novo Usuário Windows";
            this.chkCreateUser.UseVisualStyleBackColor = true;
            this.chkCreateUser.CheckedChanged += new System.EventHandler(this.chkCreateUser_CheckedChanged);
            // 
            // BackupTaskFrm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(389, 499);
            this.Controls.Add(this.chkCreateUser);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.txtUser);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.btnBrowserFolder);
            this.Controls.Add(this.txtPath);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.btnSetBackupTask);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.nudWeeks);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.dudMinutes);
            this.Controls.Add(this.dudHours);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.chklDays);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "BackupTaskFrm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Agendamento de Backup";
            ((System.ComponentModel.ISupportInitialize)(this.nudWeeks)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.CheckedListBox chklDays;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.DomainUpDown dudHours;
        private System.Windows.Forms.DomainUpDown dudMinutes;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown nudWeeks;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Button btnSetBackupTask;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Button btnBrowserFolder;
        private System.Windows.Forms.TextBox txtPath;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox txtUser;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.CheckBox chkCreateUser;
    }
}
