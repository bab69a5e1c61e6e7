// Stand-in for the IntelliSMS gateway client (IntelliSoftware.IntelliSMS), a server that can't be
// had here. Only the members Logger2008 calls. Messages go to an outbox folder instead of the
// gateway: the environment variable INTELLISMS_OUTBOX names it, else "SMS Outbox" beside the
// program. Each SendMsg writes one file <id>.txt there and takes one credit per 160 characters from
// the balance kept in <outbox>/balance.txt (a new outbox starts with 100 credits).
using System;
using System.IO;
using System.Text;

namespace IntelliSoftware
{
    public class IntelliSMSException : Exception
    {
        public IntelliSMSException(string message) : base(message) { }
    }

    public class IntelliSMSClientSideException : Exception
    {
        public IntelliSMSClientSideException(string message) : base(message) { }
    }

    public class IntelliSMS
    {
        static readonly object busy = new object();

        public string Username { get; set; } = "";
        public string Password { get; set; } = "";

        static string Outbox
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("INTELLISMS_OUTBOX");
                if (string.IsNullOrEmpty(folder)) folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SMS Outbox");
                Directory.CreateDirectory(folder);
                return folder;
            }
        }

        static string BalanceFile { get { return Path.Combine(Outbox, "balance.txt"); } }

        void CheckLogin()
        {
            if (string.IsNullOrEmpty(Username) || string.IsNullOrEmpty(Password))
                throw new IntelliSMSClientSideException("Username and Password are required");
        }

        static int ReadBalance()
        {
            if (!File.Exists(BalanceFile)) File.WriteAllText(BalanceFile, "100");
            int balance;
            if (!int.TryParse(File.ReadAllText(BalanceFile).Trim(), out balance))
                throw new IntelliSMSException("Balance file is unreadable: " + BalanceFile);
            return balance;
        }

        public int GetBalance()
        {
            CheckLogin();
            lock (busy) return ReadBalance();
        }

        public string SendMsg(string To, string Text, string From)
        {
            CheckLogin();
            int cost = Math.Max(1, (Text.Length + 159) / 160);
            lock (busy)
            {
                int balance = ReadBalance();
                if (balance < cost) throw new IntelliSMSException("Insufficient credit");
                string id = Guid.NewGuid().ToString("N");
                File.WriteAllText(Path.Combine(Outbox, id + ".txt"),
                    "To: " + To + "\r\nFrom: " + From + "\r\nUser: " + Username + "\r\nSent: " + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                    + "\r\n\r\n" + Text + "\r\n", new UTF8Encoding(false));
                File.WriteAllText(BalanceFile, (balance - cost).ToString());
                return id;
            }
        }
    }
}
