// Stand-in drive: a plain stand-in for the motor drives, not part of the product.
// One xMac-family axis module (BMAC, BMAC_H, DMAC17, DMAC23, DMAC34, uMAC): registers it keeps,
// a plain motion state and the status word that DaldeTia.Axe's StatusAxe decodes.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace DriveStandIn
{
	class Axis : Module
	{
		// status bits as StatusAxe reads them
		const int REFERENCE = 0x20000000, CLOSELOOP = 0x08000000, POWER = 0x01000000, BRAKE = 0x00100000;
		const int SOFTNEGSTATE = 0x00080000, SOFTPOSSTATE = 0x00040000;
		const int OUTPOL = 0x2000, INPOL = 0x1000, SCURVE = 0x0800, ENDMOVE = 0x0100;
		const int SOFTMODE = 0x0040, HARDNEGMODE = 0x0020, HARDPOSMODE = 0x0010, OPTCURRENT = 0x0008, STANDBY = 0x0001;

		static readonly string[] Defaults = {
			"PSP", "+0", "INP", "+0", "IAN", "+0", "OUT", "+0", "PEN", "+100000", "NEN", "-100000", "LIN", "+0",
			"ORE", "+0", "HSP", "+60000", "LSP", "+6000", "ERR", "+0", "SVO", "+24", "TEM", "+25", "TORQUE_RATIO", "+0",
			"CRA", "+500", "RCU", "+2500", "ENC", "+0", "DTE", "+30", "MTE", "+30", "TRA", "+50", "IA1", "+0", "IA2", "+0",
			"OA1", "+0", "OA2", "+0", "RTI", "+1000", "LTO", "20", "OCO", "+3", "SPE", "+0", "CAP", "+0", "CTE", "+30",
			"ATI", "+1000", "DTI", "+1000", "ICO", "+0", "IFI", "+64", "IMO", "+0", "ITI", "+100", "MSP", "+0", "MON", "+0",
			"MTO", "+0", "SSE", "+0", "SBA", "38400", "MOVE_INTERPOL", "+0", "SYNCHRO", "OFF" };
		static readonly Dictionary<string, string> LongNames = new Dictionary<string, string> {
			{ "STATUS", "STA" }, { "ERROR", "ERR" }, { "SUPPLY_VOLTAGE", "SVO" }, { "POSITION", "POS" },
			{ "TEMPERATURE", "TEM" }, { "HIGH_SPEED", "HSP" }, { "LOW_SPEED", "LSP" }, { "PROFILE_SPEED", "PSP" } };

		readonly Dictionary<string, string> registers = new Dictionary<string, string>();
		int status;
		double position, target, speed;	// speed: steps/s, towards target (MTO, MON) or free run (MSP)
		bool toTarget;
		DateTime last = DateTime.Now;

		public Axis(int address, string type)
		{
			Address = address;
			Type = type;
			Reset(true);
		}

		void Reset(bool all)
		{
			if (all) for (int i = 0; i < Defaults.Length; i += 2) registers[Defaults[i]] = Defaults[i + 1];
			registers["ERR"] = "+0";
			status &= ~(POWER | SOFTNEGSTATE | SOFTPOSSTATE);
			speed = 0;
		}

		public override string Answer(string command, bool console)
		{
			string echo = "";
			if (command.Length >= 2 && char.IsDigit(command[0]) && char.IsDigit(command[1]))
			{
				if (int.Parse(command.Substring(0, 2)) != Address) return null;
				echo = command.Substring(0, 2);
				command = command.Substring(2);
			}
			lock (registers)
			{
				string reply = Execute(command.Trim());
				if (echo == "") return reply == Refused ? null : "";	// command to all modules: no reply
				return reply == Refused ? Refused : echo + reply;
			}
		}

		string Execute(string cmd)
		{
			Move();
			if (cmd.StartsWith("#"))
			{
				int i = cmd.IndexOf(":=");
				return i < 0 ? Refused : Write(cmd.Substring(1, i - 1).Trim(), cmd.Substring(i + 2).Trim());
			}
			int sp = cmd.IndexOf(' ');
			string word = sp < 0 ? cmd : cmd.Substring(0, sp);
			string arg = sp < 0 ? "" : cmd.Substring(sp + 1).Trim();
			double value;
			bool number = double.TryParse(arg, NumberStyles.Float, CultureInfo.InvariantCulture, out value);
			switch (word)
			{
				case "RV":
					// identity: '_' fields, type in field 1, address last; "EV" follows the address echo
					return "EV_" + Type.Replace('µ', 'u') + "_STANDIN_1.00_0_" + Address.ToString("D2");
				case "REA":
				case "READ":
					int h = arg.IndexOf('#');
					return h < 0 ? Refused : Read(arg.Substring(h + 1).Trim());
				case "POW": return Flag(POWER, arg);
				case "CLO": return Flag(CLOSELOOP, arg);
				case "BRA": return Flag(BRAKE, arg);
				case "SMO": return Flag(STANDBY, arg);
				case "OCU": return Flag(OPTCURRENT, arg);
				case "SCU": return Flag(SCURVE, arg);
				case "REF": return Flag(REFERENCE, arg);
				case "SEN": return Flag(SOFTMODE, arg == "ALL" ? "ON" : arg);
				case "IPO": return Choice(INPOL, OUTPOL, arg, "OFF", "IN", "OUT", "ALL");
				case "HEN":
					if (arg == "STOP" || arg == "HALT") return Flag(ENDMOVE, arg == "HALT" ? "ON" : "OFF");
					return Choice(HARDPOSMODE, HARDNEGMODE, arg, "OFF", "POS", "NEG", "ALL", "ON");
				case "MSP":
				case "MON":
				case "MTO":
					if (!number || Error()) return Refused;
					registers[word] = arg;
					toTarget = word != "MSP";
					if (word == "MSP") speed = value;
					else
					{
						target = word == "MTO" ? value : position + value;
						speed = Math.Abs(Number("HSP"));
					}
					return "";
				case "SSE":
					if (!number || Error()) return Refused;
					registers[word] = arg;
					return "";
				case "STOP":
				case "HALT":
					speed = 0;
					return "";
				case "MRE":
					Reset(arg == "ALL");
					return "";
				case "SAD":
					if (!number || value < 0 || value > 63) return Refused;
					Address = (int)value;
					return "";
				case "SBA":
				case "MOVE_INTERPOL":
				case "SYNCHRO":
					if (arg == "" || (word == "SBA" && !number)) return Refused;
					registers[word] = arg;
					return "";
			}
			return Refused;
		}

		bool Error()
		{
			return Number("ERR") != 0;
		}

		double Number(string name)
		{
			double v;
			double.TryParse(registers[name], NumberStyles.Float, CultureInfo.InvariantCulture, out v);
			return v;
		}

		static string Signed(double v)
		{
			return ((long)Math.Round(v)).ToString("+0;-0", CultureInfo.InvariantCulture);
		}

		string Read(string name)
		{
			string key;
			if (!LongNames.TryGetValue(name, out key)) key = name;
			string value;
			if (key == "STA") value = (status | (position >= Number("PEN") && (status & SOFTMODE) != 0 ? SOFTPOSSTATE : 0)
				| (position <= Number("NEN") && (status & SOFTMODE) != 0 ? SOFTNEGSTATE : 0)).ToString(CultureInfo.InvariantCulture);
			else if (key == "POS") value = Signed(position);
			else if (key == "PSP") value = Signed(speed == 0 ? 0 : (toTarget ? Math.Sign(target - position) * speed : speed));
			else if (!registers.TryGetValue(key, out value)) return Refused;
			return name + "=" + value;
		}

		string Write(string name, string value)
		{
			string key;
			if (!LongNames.TryGetValue(name, out key)) key = name;
			double v;
			bool number = double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out v);
			if (key == "STA" || value == "") return Refused;
			if (key == "POS")
			{
				if (!number) return Refused;
				position = v;
				speed = 0;
			}
			registers[key] = value;
			return "";
		}

		string Flag(int bit, string arg)
		{
			if (arg == "ON") status |= bit;
			else if (arg == "OFF") status &= ~bit;
			else return Refused;
			if (bit == POWER && arg == "OFF") speed = 0;
			return "";
		}

		// choices in the order of StatusAxe's strings: index bit 1 = first, bit 2 = second
		string Choice(int first, int second, string arg, params string[] choices)
		{
			int i = Array.IndexOf(choices, arg);
			if (i < 0) return Refused;
			if (i > 3) i = 3;
			status = (status & ~(first | second)) | ((i & 1) != 0 ? first : 0) | ((i & 2) != 0 ? second : 0);
			return "";
		}

		// the plain motion: towards the target at the high speed, or free run at the move speed,
		// held at the soft ends when they are on
		void Move()
		{
			DateTime now = DateTime.Now;
			double dt = (now - last).TotalSeconds;
			last = now;
			if (speed == 0) return;
			if (toTarget)
			{
				double step = speed * dt;
				if (Math.Abs(target - position) <= step) { position = target; speed = 0; }
				else position += Math.Sign(target - position) * step;
			}
			else position += speed * dt;
			if ((status & SOFTMODE) != 0)
			{
				if (position > Number("PEN")) { position = Number("PEN"); speed = 0; }
				if (position < Number("NEN")) { position = Number("NEN"); speed = 0; }
			}
		}
	}
}
