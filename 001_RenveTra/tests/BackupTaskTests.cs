/*
 * Drives the real RenveTra entry point inside the test process and checks what it leaves behind.
 * Executar starts two WinForms timers and then runs the program's message loop. One timer fills
 * the form and clicks, then closes it. The other answers each message box and records its text.
 * Afterwards the tests read the tab-separated files that the scheduler and account-store stubs
 * write into a per-test folder, along with the .bat files under the shared ProgramData folder.
 * Every test assumes the order of "fill, click, answer the box, then the final action".
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace RenveTra.Tests
{
    /// <summary>
    /// O RenveTra iniciado como o usuário o inicia (Main com banco e senha do root), o formulário
    /// preenchido, "Agendar Backup" clicado e suas mensagens respondidas. O Agendador de Tarefas e as
    /// contas do Windows são os substitutos de stubs/, com seus arquivos numa pasta de cada teste.
    /// </summary>
    public class BackupTaskTests : IDisposable
    {
        /// <summary>
        /// The .bat files land in this machine-wide folder rather than in FPasta, so Dispose has to
        /// remove them by name pattern.
        /// </summary>
        private static readonly string FComandos = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelmelix Solutions", "Comandos Backup");
        private readonly string FPasta = Path.Combine(Path.GetTempPath(), "renvetra_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// A random database name keys every .bat file this test creates. Tests sharing FComandos
        /// therefore never match each other's files.
        /// </summary>
        private readonly string FBanco = "teste_" + Guid.NewGuid().ToString("N").Substring(0, 8);
        private readonly List<string> FMensagens = new List<string>();
        /// <summary>
        /// Set only when ExecuteAssembly returns normally. After a timeout it stays false, so the
        /// first Assert reports that the program did not end.
        /// </summary>
        private bool FTerminou;

        public BackupTaskTests()
        {
            Directory.CreateDirectory(FPasta);
            // Process-wide environment variables read by the stubs. They are set again for each
            // test, so each run starts with empty files in its own folder.
            Environment.SetEnvironmentVariable("SCHTASKS_FILE", Path.Combine(FPasta, "schtasks.tsv"));
            Environment.SetEnvironmentVariable("WINNT_ACCOUNTS_FILE", Path.Combine(FPasta, "accounts.tsv"));
            // Climbs from the output folder towards the root until a parent contains a "stubs"
            // directory. The loop has no other exit.
            string lStubs = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(lStubs, "stubs"))) lStubs = Path.GetDirectoryName(lStubs.TrimEnd(Path.DirectorySeparatorChar));
            lStubs = Path.Combine(lStubs, "stubs");
            string lPath = Environment.GetEnvironmentVariable("PATH");
            // Puts the stub programs ahead of the real ones on PATH. The StartsWith check stops
            // repeated test instances from prepending the same folder again.
            if (!lPath.StartsWith(lStubs)) Environment.SetEnvironmentVariable("PATH", lStubs + Path.PathSeparator + lPath);
        }

        public void Dispose()
        {
            Directory.Delete(FPasta, true);
            // Removes only this test's .bat files, for example Backup_teste_ab12cd34_SEG.bat.
            foreach (string lBat in Directory.GetFiles(FComandos, "Backup_" + FBanco + "_*.bat")) File.Delete(lBat);
        }

        /// <summary>Campo privado de um formulário (os controles do BackupTaskFrm, o texto de uma MessageBox)</summary>
        private static T Campo<T>(Form AForm, string ANome)
        {
            // Reads a private instance field by name. It is used for BackupTaskFrm's controls and
            // for Mono's MessageBoxForm fields.
            return (T)AForm.GetType().GetField(ANome, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(AForm);
        }

        /// <summary>
        /// Executa Program.Main; com o formulário aberto, AUsuario o preenche e clica; cada MessageBox é
        /// anotada em FMensagens e respondida (AResposta na pergunta Sim/Não, OK nas outras); depois AFim.
        /// Retorna quando o programa termina (FTerminou) ou, após 30 s, interrompe seu laço.
        /// </summary>
        private void Executar(Action<BackupTaskFrm> AUsuario, DialogResult AResposta, Action<BackupTaskFrm> AFim)
        {
            // A single deadline is shared by both timers. Only lCaixas checks it.
            DateTime lLimite = DateTime.Now.AddSeconds(30);
            int lEtapa = 0;
            // Dois timers: um timer do Mono não dispara de novo enquanto seu Tick não retorna (o clique fica no modal)
            Timer lCaixas = new Timer { Interval = 200 }, lUsuario = new Timer { Interval = 200 };
            lCaixas.Tick += (s, e) =>
            {
                // A message box is recognised by its runtime type name and by being visible.
                Form lCaixa = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm" && f.Visible);
                // The exception escapes the Tick handler and the running message loop. It surfaces
                // from ExecuteAssembly and is swallowed at the catch below, leaving FTerminou
                // false.
                if (DateTime.Now > lLimite) { lCaixas.Stop(); lUsuario.Stop(); throw new TimeoutException(); }
                else if (lCaixa != null)
                {
                    FMensagens.Add(Campo<string>(lCaixa, "msgbox_text"));
                    // Setting DialogResult closes the modal box. Only a Yes/No box gets AResposta;
                    // every other box is acknowledged with OK.
                    lCaixa.DialogResult = Campo<MessageBoxButtons>(lCaixa, "msgbox_buttons") == MessageBoxButtons.YesNo ? AResposta : DialogResult.OK;
                }
            };
            lUsuario.Tick += (s, e) =>
            {
                BackupTaskFrm lForm = Application.OpenForms.OfType<BackupTaskFrm>().FirstOrDefault();
                if (lForm == null || !lForm.Visible) return;
                // On the first tick with a visible form the user's actions run. The click may open
                // a modal box, which holds this tick until the box closes. The next visible tick
                // then runs AFim. If the program exited after a No, that tick never comes.
                if (lEtapa++ == 0) AUsuario(lForm);
                else { lUsuario.Stop(); AFim(lForm); }
            };
            lCaixas.Start();
            lUsuario.Start();
            try
            {
                // Executado como programa: o RenveTra.exe passa a ser o assembly de entrada
                AppDomain.CurrentDomain.ExecuteAssembly(typeof(BackupTaskFrm).Assembly.Location, new[] { FBanco, "raiz%1" });
                FTerminou = true;
            }
            catch (TimeoutException) { }
            lCaixas.Dispose();
            lUsuario.Dispose();
        }

        private static void MarcarDias(BackupTaskFrm AForm, params int[] ADias)
        {
            CheckedListBox lDias = Campo<CheckedListBox>(AForm, "chklDays");
            for (int i = 0; i < lDias.Items.Count; i++) lDias.SetItemChecked(i, ADias.Contains(i));
        }

        private static void Clicar(BackupTaskFrm AForm, string ABotao)
        {
            Button lBotao = Campo<Button>(AForm, ABotao);
            lBotao.Focus();
            lBotao.PerformClick();
        }

        private string[] Tarefas()
        {
            string lArquivo = Environment.GetEnvironmentVariable("SCHTASKS_FILE");
            // Lines beginning with "#" are skipped as headers. A missing file counts as no tasks.
            return File.Exists(lArquivo) ? File.ReadAllLines(lArquivo).Where(l => !l.StartsWith("#")).ToArray() : new string[0];
        }

        private string[] EsperarTarefas(int AQuantidade)
        {
            // Polls at most 100 times at 100 ms, which is about 10 s, until the file has
            // AQuantidade tasks. With 0 it returns at once, so an empty result only reflects the
            // present moment.
            for (int i = 0; i < 100 && Tarefas().Length < AQuantidade; i++) System.Threading.Thread.Sleep(100);
            return Tarefas();
        }

        [Fact]
        public void AgendaDoisDiasEmTresSemanasESaiAoResponderNao()
        {
            Executar(f =>
            {
                // Indexes 0 and 2 are the days named SEG and QUA in the file names and MON and WED
                // in the tasks.
                MarcarDias(f, 0, 2);
                Campo<TextBox>(f, "txtUser").Text = "operador";
                Campo<TextBox>(f, "txtPassword").Text = "s3nha";
                Campo<DomainUpDown>(f, "dudHours").Text = "22";
                Campo<DomainUpDown>(f, "dudMinutes").Text = "30";
                // The week interval appears as the third column of each task line, for example
                // weekly, 3.
                Campo<NumericUpDown>(f, "nudWeeks").Value = 3;
                Clicar(f, "btnSetBackupTask");
            }, DialogResult.No, f => { });

            Assert.True(FTerminou, "o programa não terminou ao responder Não");
            Assert.Equal(typeof(BackupTaskFrm).Assembly.Location, Pelmelix.Lib.V01.PathUtils.ExecutablePath);
            Assert.Contains("Deseja agendar mais algum Backup?", FMensagens.Single());
            string lDestino = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelmelix Solutions", "Backups");
            foreach (string lDia in new[] { "SEG", "QUA" })
            {
                string lBat = File.ReadAllText(Path.Combine(FComandos, "Backup_" + FBanco + "_" + lDia + ".bat"));
                Assert.Contains("mysqldump --user=root --password=\"raiz%%1\" --all-databases", lBat);
                Assert.EndsWith("> \"" + Path.Combine(lDestino, FBanco + "_" + lDia + ".sql") + "\"", lBat);
            }
            // Columns are task name, schedule, interval, day, time, user, password and the quoted
            // .bat path. Both sides are sorted, so the order in which tasks are written does not
            // matter.
            Assert.Equal(new[]
            {
                "Pelmelix Backup QUA\tweekly\t3\tWED\t22:30\toperador\ts3nha\t'" + Path.Combine(FComandos, "Backup_" + FBanco + "_QUA.bat") + "'",
                "Pelmelix Backup SEG\tweekly\t3\tMON\t22:30\toperador\ts3nha\t'" + Path.Combine(FComandos, "Backup_" + FBanco + "_SEG.bat") + "'",
            }, EsperarTarefas(2).OrderBy(t => t));
        }

        [Fact]
        public void CriaOAdministradorQueExecutaAsTarefasESimReiniciaOFormulario()
        {
            bool[] lMarcados = null;
            string lHora = null;
            bool lCriar = true;
            Executar(f =>
            {
                // txtUser is left at its starting text here, yet the expected account is
                // NovoUsuario. With chkCreateUser checked, that name is what gets created, given
                // the password and added to Administrators.
                Campo<CheckBox>(f, "chkCreateUser").Checked = true;
                Campo<TextBox>(f, "txtPassword").Text = "Nova#1";
                // Index 5 is Saturday, and the expected task line shows SAT at 17:00, the
                // untouched default time.
                MarcarDias(f, 5);
                Clicar(f, "btnSetBackupTask");
            }, DialogResult.Yes, f =>
            {
                CheckedListBox lDias = Campo<CheckedListBox>(f, "chklDays");
                // These values are read after the Yes answer and show the form's reset state: the
                // first five days checked, 17:00, and the create-user box cleared.
                lMarcados = Enumerable.Range(0, 7).Select(lDias.GetItemChecked).ToArray();
                lHora = Campo<DomainUpDown>(f, "dudHours").Text + ":" + Campo<DomainUpDown>(f, "dudMinutes").Text;
                lCriar = Campo<CheckBox>(f, "chkCreateUser").Checked;
                Clicar(f, "btnClose");
            });

            Assert.True(FTerminou, "o programa não terminou ao clicar Fechar");
            Assert.Contains("Deseja agendar mais algum Backup?", FMensagens.Single());
            string[] lContas = File.ReadAllLines(Environment.GetEnvironmentVariable("WINNT_ACCOUNTS_FILE"));
            Assert.Contains("user\tNovoUsuario\tNova#1\t", lContas);
            Assert.Contains("group\tAdministrators\tNovoUsuario", lContas);
            Assert.Contains("\tSAT\t17:00\tNovoUsuario\tNova#1\t", EsperarTarefas(1).Single());
            Assert.All(lMarcados.Take(5), Assert.True);
            Assert.Equal("17:00", lHora);
            Assert.False(lCriar);
        }

        [Theory]
        [InlineData("dias", "É necessário escolher pelo menos 1 dia na semana para o Backup ocorrer")]
        [InlineData("txtUser", "É necessário preencher TODOS os campos")]
        [InlineData("senha", "É necessário preencher TODOS os campos")]
        public void RecusaFormularioIncompleto(string AFalta, string AAviso)
        {
            Executar(f =>
            {
                // The "senha" case leaves the password empty. The other two cases depend on
                // txtUser starting filled, since they never set it.
                if (AFalta != "senha") Campo<TextBox>(f, "txtPassword").Text = "s3nha";
                // Called with no indexes, this unchecks every day.
                if (AFalta == "dias") MarcarDias(f);
                else if (AFalta == "txtUser")
                {
                    TextBox lCampo = Campo<TextBox>(f, AFalta);
                    lCampo.Focus();
                    lCampo.Text = "";
                }
                Clicar(f, "btnSetBackupTask");
            }, DialogResult.Yes, f => Clicar(f, "btnClose"));

            Assert.True(FTerminou, "o programa não terminou ao clicar Fechar");
            // Exactly one message, the warning, is expected. No success message or Yes/No question
            // follows, and neither tasks nor .bat files are created.
            Assert.Equal(new[] { AAviso }, FMensagens);
            Assert.Empty(EsperarTarefas(0));
            Assert.Empty(Directory.GetFiles(FComandos, "Backup_" + FBanco + "_*.bat"));
        }

        /// <summary>Uma hora que o Agendador recusa: o erro é mostrado, não o sucesso, e o formulário fica aberto.</summary>
        [Fact]
        public void RecusaDoAgendadorEhMostradaComoErro()
        {
            Executar(f =>
            {
                Campo<TextBox>(f, "txtPassword").Text = "s3nha";
                // Hour 25 makes the scheduler stub exit with code 1. The error names SEG, the
                // first day checked by default, and no task is written.
                Campo<DomainUpDown>(f, "dudHours").Text = "25";
                Clicar(f, "btnSetBackupTask");
            }, DialogResult.No, f => Clicar(f, "btnClose"));

            Assert.True(FTerminou, "o programa não terminou ao clicar Fechar");
            Assert.Equal(new[] { "Ocorreu um erro no agendamento: " + Environment.NewLine + "O Agendador de Tarefas recusou o Backup de SEG (código 1)" }, FMensagens);
            Assert.Empty(EsperarTarefas(0));
        }
    }
}
