// Stand-in for System.DirectoryServices' WinNT provider, i.e. the Windows local account store
// (Mono's DirectoryEntry speaks only LDAP). Only what RenveTra's CreateWindowsUser calls:
// DirectoryEntry(path), Children.Add/Find, Invoke("SetPassword"|"Put"|"Add"), CommitChanges, Path.
// Users (name, password, description) and groups with their members are kept as tab-separated
// lines in a plain file: $WINNT_ACCOUNTS_FILE, by default ~/.local/share/stubs/winnt-accounts.tsv.
// A new store holds the group "Administrators".
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace System.DirectoryServices
{
    public class DirectoryEntry
    {
        private const string Prefixo = "WinNT://";
        private readonly string FComputador;
        private readonly string FNome;   // null: o próprio computador
        private readonly string FClasse;
        private string FSenha;
        private string FDescricao = "";
        private bool FNovo;

        public DirectoryEntry(string path)
        {
            if (path == null || !path.StartsWith(Prefixo, StringComparison.OrdinalIgnoreCase))
                throw new NotSupportedException("Only WinNT:// paths are stood in for: " + path);
            string[] lPartes = path.Substring(Prefixo.Length).Split(',');
            string[] lSegmentos = lPartes[0].Split('/');
            FComputador = lSegmentos[0];
            FNome = lSegmentos.Length > 1 ? lSegmentos[lSegmentos.Length - 1] : null;
            FClasse = lPartes.Length > 1 ? lPartes[1] : (FNome == null ? "computer" : null);
        }

        internal DirectoryEntry(string AComputador, string ANome, string AClasse, bool ANovo)
            : this(Prefixo + AComputador + "/" + ANome + "," + AClasse)
        {
            FNovo = ANovo;
        }

        public string Path
        {
            get { return Prefixo + FComputador + (FNome == null ? "," + FClasse : "/" + FNome); }
        }

        public DirectoryEntries Children
        {
            get { return new DirectoryEntries(FComputador); }
        }

        public object Invoke(string methodName, params object[] args)
        {
            switch ((FClasse ?? "") + "." + methodName)
            {
                case "user.SetPassword":
                    FSenha = Convert.ToString(args[0]);
                    if (!FNovo)
                    {
                        List<string[]> lLidas = Ler();
                        Conta(lLidas, "user", FNome)[2] = FSenha;
                        Salvar(lLidas);
                    }
                    return null;
                // The real Put accepts any property name, while this stub takes only Description.
                case "user.Put":
                    if (!String.Equals(Convert.ToString(args[0]), "Description", StringComparison.OrdinalIgnoreCase))
                        throw new NotSupportedException("Only the property Description is stood in for.");
                    FDescricao = Convert.ToString(args[1]);
                    return null;
                case "group.Add":
                    string lMembro = new DirectoryEntry(Convert.ToString(args[0])).FNome;
                    List<string[]> lContas = Ler();
                    if (Conta(lContas, "user", lMembro) == null)
                        throw new InvalidOperationException("There is no such user: " + lMembro);
                    string[] lGrupo = Conta(lContas, "group", FNome);
                    List<string> lMembros = lGrupo[2].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                    if (lMembros.Contains(lMembro, StringComparer.OrdinalIgnoreCase))
                        throw new InvalidOperationException("The specified account name is already a member of the group.");
                    lMembros.Add(lMembro);
                    lGrupo[2] = String.Join(",", lMembros);
                    Salvar(lContas);
                    return null;
            }
            throw new NotSupportedException("Not stood in for: " + FClasse + "." + methodName);
        }

        public void CommitChanges()
        {
            if (FClasse != "user") return;
            List<string[]> lContas = Ler();
            string[] lUsuario = Conta(lContas, "user", FNome);
            if (FNovo)
            {
                if (lUsuario != null) throw new InvalidOperationException("The account already exists.");
                lContas.Add(new[] { "user", FNome, FSenha ?? "", FDescricao });
                FNovo = false;
            }
            else if (lUsuario != null)
            {
                lUsuario[3] = FDescricao;
            }
            Salvar(lContas);
        }

        internal static string Arquivo
        {
            get
            {
                return Environment.GetEnvironmentVariable("WINNT_ACCOUNTS_FILE")
                    ?? System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local", "share", "stubs", "winnt-accounts.tsv");
            }
        }

        internal static List<string[]> Ler()
        {
            if (!File.Exists(Arquivo)) return new List<string[]> { new[] { "group", "Administrators", "" } };
            return File.ReadAllLines(Arquivo).Where(lLinha => lLinha.Length > 0 && !lLinha.StartsWith("#"))
                .Select(lLinha => lLinha.Split('\t')).ToList();
        }

        internal static string[] Conta(List<string[]> AContas, string AClasse, string ANome)
        {
            return AContas.FirstOrDefault(lLinha => lLinha[0] == AClasse && String.Equals(lLinha[1], ANome, StringComparison.OrdinalIgnoreCase));
        }

        private static void Salvar(List<string[]> AContas)
        {
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(Arquivo));
            File.WriteAllLines(Arquivo, new[] { "# kind\tname\tpassword (user) or members (group)\tdescription" }
                .Concat(AContas.Select(lLinha => String.Join("\t", lLinha))));
        }
    }

    public class DirectoryEntries
    {
        private readonly string FComputador;

        internal DirectoryEntries(string AComputador)
        {
            FComputador = AComputador;
        }

        public DirectoryEntry Add(string name, string schemaClassName)
        {
            return new DirectoryEntry(FComputador, name, schemaClassName, true);
        }

        /// <summary>
        /// A missing user or group makes the real Find throw a COMException. This stub throws
        /// InvalidOperationException instead.
        /// </summary>
        public DirectoryEntry Find(string name, string schemaClassName)
        {
            if (DirectoryEntry.Conta(DirectoryEntry.Ler(), schemaClassName, name) == null)
                throw new InvalidOperationException("The " + schemaClassName + " name could not be found: " + name);
            return new DirectoryEntry(FComputador, name, schemaClassName, false);
        }
    }
}
