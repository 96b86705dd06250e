// Stand-in drive: a plain stand-in for the motor drives, not part of the product.
// One MAC23 or MAC34 module: it answers only the 14 hex digit register frames that MiCom's MAC
// translation sends (address, operation, data) and keeps them as a register store. Writes
// (operations 0x00 to 0x1F) are stored and acknowledged with no data; reads (0x20 to 0x2B) answer
// 11 characters: the address echo, the low digit of the operation and 8 hex digits. Writes to
// address FF (all modules) are stored too. Any other command to its address is refused (XERR),
// so MiCom's "/MAC23/" probe follows a plain "NNRV".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace DriveStandIn
{
	class MacModule : Module
	{
		readonly Dictionary<int, string> registers = new Dictionary<int, string>();	// write operation -> its 10 data digits
		readonly byte[] eeprom = new byte[0x200];	// from 0x2900: identity text; 0x2A40: nominal current

		public MacModule(int address, string type)
		{
			Address = address;
			Type = type;
			// identity as MiCom's probes read it: '_' fields, type in field 1, address last
			string identity = "STANDIN_" + type.ToUpperInvariant() + "_1.00_0_0_" + address.ToString("D2");
			for (int i = 0; i < eeprom.Length; i++) eeprom[i] = (byte)(i < identity.Length ? identity[i] : ' ');
			eeprom[0x140] = 0xFF;
			registers[0x0E] = "0000003200";	// non-zero low and high speed codes, which RL needs
			registers[0x0D] = "0000000320";
		}

		public override string Answer(string command, bool console)
		{
			bool all = command.StartsWith("FF");	// frame to all modules: writes only
			if (!all && (command.Length < 2 || !char.IsDigit(command[0]) || !char.IsDigit(command[1]))) return null;
			if (!all && int.Parse(command.Substring(0, 2)) != Address) return null;
			int op;
			if (command.Length != 14 || !int.TryParse(command.Substring(2, 2), NumberStyles.AllowHexSpecifier, null, out op)) return all ? null : Refused;
			string data = command.Substring(4);
			lock (registers)
			{
				if (op < 0x20)
				{
					registers[op] = data;
					if (op == 0x0B) registers[0x13] = "0000000000";	// DI: position to zero
					return "";
				}
				if (all) return null;
				string value = Read(op, data);
				return value == null ? Refused : command.Substring(0, 2) + command[3] + value;
			}
		}

		// digits [start, start+length) of what the write operation last stored
		string W(int op, int start, int length)
		{
			string data;
			if (!registers.TryGetValue(op, out data)) data = "0000000000";
			return data.Substring(start, length);
		}

		string Read(int op, string data)
		{
			switch (op)
			{
				case 0x20: return W(0x13, 2, 8);	// RP: position (GA)
				case 0x22: return W(0x09, 2, 8);	// RB: positive end (BP)
				case 0x23: return W(0x0A, 2, 8);	// RB: negative end (BN)
				case 0x25: return W(0x0E, 6, 2) + "00" + W(0x0D, 6, 4);	// RL: low speed, high speed
				case 0x26: return W(0x0F, 8, 2) + W(0x0C, 8, 2) + W(0x02, 9, 1) + W(0x03, 9, 1) + W(0x1C, 8, 2);	// RL: acceleration, current, modes, DG
				case 0x21:	// RX
				case 0x24:	// end of RV
				case 0x27:	// RA
				case 0x2B:	// RF
					return "00000000";
				case 0x29:	// EEPROM words (RV, nominal current)
				case 0x2A:
					int adr;
					if (!int.TryParse(data.Substring(0, 2), NumberStyles.AllowHexSpecifier, null, out adr)) return null;
					adr += (op - 0x29) * 0x100;
					if (adr + 4 > eeprom.Length) return null;
					StringBuilder s = new StringBuilder();
					for (int i = 0; i < 4; i++) s.Append(eeprom[adr + i].ToString("X2"));
					return s.ToString();
			}
			return null;
		}
	}
}
