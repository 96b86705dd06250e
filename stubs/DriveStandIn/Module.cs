// Stand-in drive: a plain stand-in for the motor drives, not part of the product.
// One module on the drive's bus. Every command the drive receives is offered to each of its
// modules in turn; the first answer that is not null is sent back.
using System;

namespace DriveStandIn
{
	public abstract class Module
	{
		// Answer for a command the module refuses: XERR in the XON protocol, ":!" on the console.
		public const string Refused = "\u0017";

		public int Address;
		public string Type;

		// command: as received, upper case, without framing (e.g. "01REA #STA").
		// Returns the reply data without framing, starting with the address echo; "" for a
		// command executed with no reply; null when the command is not for this module.
		public abstract string Answer(string command, bool console);

		public static Module Create(int address, string type)
		{
			switch (type.Replace('µ', 'U').ToUpperInvariant())
			{
				case "BMAC":
				case "BMAC_H":
				case "DMAC17":
				case "DMAC23":
				case "DMAC34":
				case "UMAC":
				case "XMAC":
					return new Axis(address, type);
				case "MAC23":
				case "MAC34":
					return new MacModule(address, type);
				case "F3005":
				case "F3010":
				case "F3015":
				case "F30XX":
					return new F30xxModule(address, type);
				default:
					throw new ArgumentException("unknown module type: " + type);
			}
		}
	}
}
