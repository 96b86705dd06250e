using System;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DriveStandIn;
using MonMiCom;
using Xunit;

// the tests share the stand-in drive's fixed ports and MonMiCom's static windows
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MonMiCom.Tests
{
	/// <summary>
	/// Runs MonMenu as Program.Main does, from a MonMiCom.cf written in the application folder,
	/// and reaches the windows' controls and handlers as a user would.
	/// </summary>
	static class Mon
	{
		public static readonly string Ip = Environment.GetEnvironmentVariable("DALDETIA_ETH_DISCOVERY") ?? "127.0.0.1";
		public static string Cf { get { return Path.Combine(Application.StartupPath, "MonMiCom.cf"); } }
		public static string Lg { get { return Path.Combine(Application.StartupPath, "MonMiCom.lg"); } }

		public static Drive Drive(params string[] modules)
		{
			Environment.SetEnvironmentVariable("DALDETIA_ETH_DISCOVERY", Ip);
			var drive = new Drive(Ip, modules);
			drive.Start();
			return drive;
		}

		// The body on an STA thread that owns its forms. MonMenu keeps its files in
		// Application.StartupPath (the test host's folder): files found there are put back after.
		public static void Run(Action body)
		{
			string[] files = { Cf, Cf + "1", Lg, "DaldeTia.Com.log" };
			foreach (string f in files)
				if (File.Exists(f)) File.Move(f, f + ".keep");
			Exception failure = null;
			var t = new Thread(() => { try { body(); } catch (Exception ex) { failure = ex; } });
			t.SetApartmentState(ApartmentState.STA);
			t.Start();
			t.Join();
			foreach (string f in files)
			{
				File.Delete(f);
				if (File.Exists(f + ".keep")) File.Move(f + ".keep", f);
			}
			if (failure != null) throw new Exception(failure.Message, failure);
		}

		// a fresh start: English unless MonMiCom.lg says FR, the context from cf (none if null)
		public static MonMenu Open(string cf)
		{
			MonMenu.f_english = true;
			File.Delete(Cf);
			if (cf != null) File.WriteAllText(Cf, cf.Replace("|", "\n"));
			var m = new MonMenu();
			m.Show();
			return m;
		}

		public static void Close(MonMenu m)
		{
			foreach (Form f in m.MdiChildren) f.Close();
			m.Close();
			m.Dispose();
		}

		public static object Get(object o, string field)
		{
			return o.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
		}

		public static object Call(object o, string method, params object[] args)
		{
			return o.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(o, args);
		}

		// a user event: the handler the designer wired, with empty arguments
		public static void Click(object o, string handler)
		{
			Call(o, handler, null, EventArgs.Empty);
		}

		// pumps messages (MiCom's refresh timer, worker Invokes) until the condition holds;
		// every modal box met on the way is handed to answer, or closed
		public static bool Until(Func<bool> condition, Action<Form> answer = null)
		{
			DateTime limit = DateTime.Now.AddSeconds(20);
			var closer = new System.Windows.Forms.Timer { Interval = 200 };
			closer.Tick += (s, e) =>
			{
				foreach (Form box in new System.Collections.ArrayList(Application.OpenForms))
					if (box.Modal) { if (answer != null) answer(box); else box.Close(); }
			};
			closer.Start();
			try
			{
				while (DateTime.Now < limit)
				{
					Application.DoEvents();
					if (condition()) return true;
					Thread.Sleep(20);
				}
				return false;
			}
			finally { closer.Dispose(); }
		}
	}
}
