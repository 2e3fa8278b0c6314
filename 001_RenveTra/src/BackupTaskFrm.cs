/*
 * Gathers a backup schedule from the form and turns it into Windows scheduled tasks. Each checked
 * weekday gets a batch file that runs mysqldump into a per-day .sql file, plus a weekly schtasks
 * entry that runs that batch under the given account. It can first create a local Windows user and
 * add it to the Administrators group. The Validating handlers put messages into errorProvider, and
 * IsFormValid reads them back, so ValidateChildren must run before each scheduling attempt.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.DirectoryServices;
using System.Windows.Forms;
using Pelmelix.Lib.V01;
using System.IO;
using System.Security.Principal;

namespace RenveTra
{
    public partial class BackupTaskFrm : Form
    {
        /// <summary>
        /// Shared dialog whose SelectedPath is the folder where the .sql dumps are written; txtPath
        /// only mirrors it for display.
        /// </summary>
        private readonly FolderBrowserDialog fbd = new FolderBrowserDialog();
        /// <summary>
        /// Database name used only to build the dump and batch file names.
        /// </summary>
        readonly string FDataBaseName;
        /// <summary>
        /// Root password written into each batch file's mysqldump command line.
        /// </summary>
        readonly string FRootPswd;
        /// <summary>
        /// Controls that IsFormValid checks, in order, for a non-empty errorProvider message; the
        /// first one with a message gets focus.
        /// </summary>
        private List<Control> FValidateList;
        private bool FIsResettingForm;

        public BackupTaskFrm(string ABanco, string ARootPswd)
        {
            // InitializeComponent must run first, because the day items and controls used by the
            // next calls are created there.
            InitializeComponent();
            CheckDefaultDays();
            ConfigValidateList();
            txtUser.Text = Environment.UserName;
            // The default dump folder is the path PathUtils.GetSubFolder returns for the
            // machine-wide common application data folder.
            fbd.SelectedPath = PathUtils.GetSubFolder(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),"Pelmelix Solutions", "Backups");
            txtPath.Text = fbd.SelectedPath;
            FDataBaseName = ABanco;
            FRootPswd = ARootPswd;
        }
            
        private void CheckDefaultDays()
        {
            /*Seleciona os primeiros 5 dias semana (Seg à Sex) por padrão*/
            for (int i = 0; i < 5; i++)
            {
                // Indexes 0 to 4 are Monday to Friday in the order the designer adds the items.
                chklDays.SetItemChecked(i, true);
            }
        }

        private void btnSetBackupTask_Click(object sender, EventArgs e)
        {
            // This check also guarantees that GetCheckedDays has at least one trailing comma to
            // strip.
            if (chklDays.CheckedItems.Count == 0)
            {
                MessageBox.Show("É necessário escolher pelo menos 1 dia na semana para o Backup ocorrer", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                chklDays.Focus();
                return;
            }

            // Runs every Validating and Validated handler, so errorProvider holds fresh messages
            // before IsFormValid reads them.
            ValidateChildren();

            if (!IsFormValid())
            {
                MessageBox.Show("É necessário preencher TODOS os campos", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            try
            {
                if (chkCreateUser.Checked)
                {
                    // If user creation throws, the catch below shows the error and SetTask is
                    // never reached.
                    CreateWindowsUser(txtUser.Text.Trim(), txtPassword.Text.Trim());
                }
                
                SetTask();

                DialogResult result = MessageBox.Show("O Agendamento do(s) Backup(s) foi realizado com sucesso!" + Environment.NewLine + "Deseja agendar mais algum Backup?" , "Agendamento Realizado", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                // Yes keeps the form open with its user, password, path and week count kept, ready
                // for another schedule.
                if (result == System.Windows.Forms.DialogResult.No || result == System.Windows.Forms.DialogResult.Cancel)
                {
                    Application.Exit();
                    return;
                }

                ResetForm();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Ocorreu um erro no agendamento: " + Environment.NewLine + ex.Message, "ERRO", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Cria um Usuário Windows com privilégios de Adminsitrador
        /// </summary>
        /// <param name="AName">Nome do Usuário</param>
        /// <param name="APass">Senha do Usuário</param>
        public void CreateWindowsUser(string AName, string APass)
        {
            ChangeStatus("Criando Usuário Windows...");

            try
            {
                // WinNT provider bound to the local computer; users and groups are added as its
                // children.
                DirectoryEntry dir = new DirectoryEntry("WinNT://" + Environment.MachineName + ",computer");
                DirectoryEntry usr = dir.Children.Add(AName, "user");
                // The password is set through the native user object before CommitChanges saves
                // the new account.
                usr.Invoke("SetPassword", new object[] { APass });
                usr.Invoke("Put", new object[] { "Description", "" });
                usr.CommitChanges();

                DirectoryEntry grp;
                //O grupo dos Administradores pelo seu SID, pois o nome muda com o idioma do Windows (Administradores)
                string sGrupo = new SecurityIdentifier(WellKnownSidType.BuiltinAdministratorsSid, null).Translate(typeof(NTAccount)).Value;
                // Translate returns a domain-qualified name such as BUILTIN\Administrators; only
                // the part after the last backslash is the group's local name.
                grp = dir.Children.Find(sGrupo.Substring(sGrupo.LastIndexOf('\\') + 1), "group");
                if (grp != null)
                {
                    grp.Invoke("Add", new object[] { usr.Path });
                }
            }
            catch (Exception ex)
            {
                // Wraps any directory failure so the click handler shows it with the inner
                // message.
                throw new Exception("O teste de Conexão Falhou!: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Reinicia o Formulário para possibilitar um novo Agendamento
        /// </summary>
        private void ResetForm()
        {
            // Must be set before chkCreateUser.Checked changes and cleared after it.
            FIsResettingForm = true; /*Evita que o CheckedChanged altere os campos Usuário e Senha*/

            ChangeStatus("");
            CheckDefaultDays();
            dudHours.Text = "17";
            dudMinutes.Text = "00";
            chkCreateUser.Checked = false;

            FIsResettingForm = false;
        }
        
        /// <summary>
        /// Verifica se todos os controles obrigatórios estão válidos
        /// </summary>
        /// <returns>True se estiver válido</returns>
        private bool IsFormValid()
        {
            foreach (Control item in FValidateList)
            {
                if(!String.IsNullOrEmpty(errorProvider.GetError(item)))
                {
                    // txtPath is disabled, so it cannot take focus; the form is still reported
                    // invalid.
                    if(item.CanFocus)
                    {
                        item.Focus();
                    }
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Configura a lista de validação
        /// </summary>
        private void ConfigValidateList()
        {
            FValidateList = new List<Control>
            {
                txtUser,
                txtPassword,
                dudHours,
                dudMinutes,
                nudWeeks,
                txtPath
            };
        }

        /// <summary>
        /// Faz o agendamento dos Backups
        /// </summary>
        private void SetTask()
        {
            // Folder that receives one batch file per scheduled weekday.
            string sBatDir = PathUtils.GetSubFolder(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelmelix Solutions", "Comandos Backup");

            //Busca no chklDays os dias marcados
            string days = GetCheckedDays();
            string weeks = nudWeeks.Value.ToString().Trim();
            // Produces HH:mm for schtasks /st, for example "17" and "00" give 17:00.
            string time = dudHours.Text.Trim() + ":" + dudMinutes.Text.Trim();
            string user = txtUser.Text.Trim();
            string pass = txtPassword.Text.Trim();

            //Processo
            Process p = new Process();
            p.StartInfo.FileName = System.IO.Path.Combine(Environment.SystemDirectory, "schtasks.exe");
            p.StartInfo.WorkingDirectory = Environment.SystemDirectory;
           
            ChangeStatus("Agendando Backups...");

            // Example: Monday and Wednesday checked give "MON,WED"; for MON the dump is
            // <folder>\<db>_SEG.sql and the batch is Backup_<db>_SEG.bat.
            string[] sDays = days.Split(',');
            foreach (string item in sDays)
            {
                string sChkDay = TranslateDay(item); //Traduz o dia (Seg, Ter, Qua, Qui, ...)
                string sDumpFileName = System.IO.Path.Combine(fbd.SelectedPath, FDataBaseName + "_" + sChkDay + ".sql"); //Cria o Nome do arquivo que conterá o Backup diário. Ex: Nome_Seg.sql
                // Doubling % stops the batch interpreter from treating parts of the password as
                // variable references.
                string sBatFile = "@echo off" + Environment.NewLine + "mysqldump --user=root --password=\"" + (FRootPswd ?? "").Replace("%", "%%") + "\" --all-databases --add-locks --add-drop-table --disable-keys > \"" + sDumpFileName + "\""; //Cria o Arquivo em Batch contendo o Backup do BancoX
                string sBatFilePath = System.IO.Path.Combine(sBatDir, "Backup_" + FDataBaseName + "_" + sChkDay + ".bat"); //Cria o Nome do arquivo em Batch Backup_Nome_Seg.bat
                // Overwrites any earlier batch for the same database and day.
                File.WriteAllText(sBatFilePath, sBatFile);
                  
                //Cria o Argumento para criar as tarefas do agendador via tarefa
                p.StartInfo.Arguments = "/create /f /tn \"Pelmelix Backup " + sChkDay + "\" /sc weekly /mo " + weeks + " /d " + item + " /st " + time + " /ru \"" + user.Replace("\"", "\\\"") + "\" /rp \"" + pass.Replace("\"", "\\\"") + "\" /tr \"'" + sBatFilePath + "'\""; 
                // The same Process object is restarted for each day with new arguments;
                // WaitForExit makes the tasks get created one after another.
                p.Start();
                p.WaitForExit();
                // A non-zero exit aborts the loop, so days already processed stay scheduled and
                // later days are not.
                if (p.ExitCode != 0)
                {
                    throw new Exception("O Agendador de Tarefas recusou o Backup de " + sChkDay + " (código " + p.ExitCode + ")");
                }

                // Lets the form repaint between schtasks runs.
                Application.DoEvents();
            }

            ChangeStatus("Backups Agendados!");
            p.Close();
        }

        /// <summary>
        /// Trocar Texto no Status 
        /// </summary>
        /// <param name="AStatus">Novo Texto de Status</param>
        public void ChangeStatus(string AStatus)
        {
            // Invoke runs the update on the thread that owns the form's handle, so the handle must
            // already exist.
            Invoke(new Action(() =>
            {
                lblStatus.Text = AStatus;
            }));
            // Forces the label to repaint before the long-running work that follows on the UI
            // thread.
            Application.DoEvents();
        }

        /// <summary>
        /// Traduz o valor dos dias selecionados da Checklist em PT-BR. 
        /// Ex: MON (Segunda-Feira) irá retornar SEG
        /// </summary>
        /// <param name="AChkDay">Valor do itens selecionados</param>
        private string TranslateDay(string AChkDay)
        {
            // Input comes only from the English codes produced by GetCheckedDays; anything else
            // yields an empty string.
            switch (AChkDay)
            {
                case "MON": return "SEG";
                case "TUE": return "TER";
                case "WED": return "QUA";
                case "THU": return "QUI";
                case "FRI": return "SEX";
                case "SAT": return "SAB";
                case "SUN": return "DOM";
            }
            return "";
        }

        /// <summary>
        /// Pegar os dias da semana selecionados na chekclistbox chklDays
        /// </summary>
        /// <returns>Valor que irá dispara o Agendamento</returns>
        private string GetCheckedDays()
        {
            // Builds a comma-separated list in list order, for example "MON,TUE,WED,THU,FRI,"
            // before the trailing comma is removed.
            string ret = "";
            foreach (var item in chklDays.CheckedItems)
            {
                switch (item.ToString())
                {
                    case "Segunda-Feira": ret += "MON,"; break;
                    case "Terça-Feira": ret += "TUE,"; break;
                    case "Quarta-Feira": ret += "WED,"; break;
                    case "Quinta-Feira": ret += "THU,"; break;
                    case "Sexta-Feira": ret += "FRI,"; break;
                    case "Sábado": ret += "SAT,"; break;
                    case "Domingo": ret += "SUN,"; break;
                }
            }
            // Throws if nothing matched, so callers must ensure at least one day is checked.
            ret = ret.Substring(0, ret.Length - 1);
            return ret;
        }

        private void btnBrowserFolder_Click(object sender, EventArgs e)
        {
            //Mostra a tela de Browser Folder
            fbd.RootFolder = Environment.SpecialFolder.MyComputer;
            // On Cancel, SelectedPath and txtPath keep their previous value.
            if (fbd.ShowDialog() == DialogResult.OK) 
            { 
                txtPath.Text = fbd.SelectedPath;
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }

        private void txtUser_Validating(object sender, CancelEventArgs e)
        {
            // Clearing first removes a stale message once the field has been corrected.
            errorProvider.SetError(txtUser, "");
            if (String.IsNullOrWhiteSpace(txtUser.Text.Trim()))
            {
                errorProvider.SetError(txtUser, "O Usuário não pode estar em branco");
            }
        }

        /// <summary>
        /// Uses the Validated event rather than Validating, but sets the same kind of errorProvider
        /// message that IsFormValid reads.
        /// </summary>
        private void txtPassword_Validated(object sender, EventArgs e)
        {
            errorProvider.SetError(txtPassword, "");
            if (String.IsNullOrWhiteSpace(txtPassword.Text.Trim()))
            {
                errorProvider.SetError(txtPassword, "A Senha não pode estar em branco");
            }
        }

        private void dudHours_Validating(object sender, CancelEventArgs e)
        {
            errorProvider.SetError(dudHours, "");
            if (String.IsNullOrWhiteSpace(dudHours.Text.Trim()))
            {
                errorProvider.SetError(dudHours, "As Horas não podem estar em branco");
            }
        }

        private void dudMinutes_Validating(object sender, CancelEventArgs e)
        {
            errorProvider.SetError(dudMinutes, "");
            if (String.IsNullOrWhiteSpace(dudMinutes.Text.Trim()))
            {
                errorProvider.SetError(dudMinutes, "Os Minutos não podem estar em branco");
            }
        }

        /// <summary>
        /// The designer limits nudWeeks to 1 through 52, so this only catches blank text.
        /// </summary>
        private void nudWeeks_Validating(object sender, CancelEventArgs e)
        {
            errorProvider.SetError(nudWeeks, "");
            if (String.IsNullOrWhiteSpace(nudWeeks.Text.Trim()))
            {
                errorProvider.SetError(nudWeeks, "As Semanas não podem estar em branco");
            }
        }

        /// <summary>
        /// txtPath is disabled, so its error is set from the browse button's Validating event
        /// instead.
        /// </summary>
        private void btnBrowserFolder_Validating(object sender, CancelEventArgs e)
        {
            errorProvider.SetError(txtPath, "");
            if (String.IsNullOrWhiteSpace(txtPath.Text.Trim()))
            {
                errorProvider.SetError(txtPath, "O Caminho dos backups não podem estar em branco");
            }
        }

        private void chkCreateUser_CheckedChanged(object sender, EventArgs e)
        {
            if(!FIsResettingForm)
            {
                // Switching the mode replaces the user name and clears the password, so the
                // password must be typed again.
                txtUser.Text = chkCreateUser.Checked ? "NovoUsuario" : Environment.UserName;
                txtPassword.Text = "";
            }
        }
    }
}
