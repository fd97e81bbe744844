// Stand-in for the MODBUS RTU devices on the serial line (pressure sensors and the
// MODBUS_config device types): a slave on one end of a pty pair that answers at the bus
// addresses of its register maps (stubs/Device/maps/*.txt). Functions 01, 03, 04, 06, 0x0F,
// 0x10, and the sensor's own 0x46 (write settings) and 0x47 (write a ZMD register).
// Usage: mono Device.exe <pty path> <map file>...
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace Device
{
	class Slave
	{
		public byte Address;
		public Dictionary<int, ushort> Hr = new Dictionary<int, ushort>();
		public Dictionary<int, ushort> Ir = new Dictionary<int, ushort>();
		public Dictionary<int, bool> Co = new Dictionary<int, bool>();
	}

	static class Program
	{
		static List<Slave> Slaves = new List<Slave>();
		static Random Rnd = new Random();
		// Command registers: they read back 0 once the command is written.
		static readonly int[] Commands = { 1046, 1048, 1051, 1053, 1054, 1055 };

		static int Num(string s)
		{
			return s.StartsWith("0x", StringComparison.OrdinalIgnoreCase) ? Convert.ToInt32(s.Substring(2), 16) : int.Parse(s);
		}

		static void LoadMap(string file)
		{
			Slave dev = null;
			foreach (string line in File.ReadAllLines(file))
			{
				string[] w = line.Split('#')[0].Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
				if (w.Length < 2)
					continue;
				if (w[0] == "address")
				{
					dev = new Slave { Address = (byte)Num(w[1]) };
					Slaves.Add(dev);
					continue;
				}
				int start = Num(w[1]);
				for (int i = 2; i < w.Length; i++)
				{
					if (w[0] == "hr") dev.Hr[start + i - 2] = (ushort)Num(w[i]);
					else if (w[0] == "ir") dev.Ir[start + i - 2] = (ushort)Num(w[i]);
					else if (w[0] == "co") dev.Co[start + i - 2] = Num(w[i]) != 0;
				}
			}
		}

		public static ushort Crc(byte[] b, int len)
		{
			int crc = 0xFFFF;
			for (int i = 0; i < len; i++)
			{
				crc ^= b[i];
				for (int k = 0; k < 8; k++)
					crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xA001 : crc >> 1;
			}
			return (ushort)crc;
		}

		// Length of the request that starts the buffer, or 0 when it cannot be told yet.
		static int FrameLength(List<byte> b)
		{
			if (b.Count < 2)
				return 0;
			switch (b[1])
			{
				case 0x0F: case 0x10: case 0x46:
					return b.Count < 7 ? 0 : 9 + b[6];
				default:
					return 8;
			}
		}

		static ushort ReadReg(Slave dev, Dictionary<int, ushort> table, int reg)
		{
			if (table == dev.Hr && reg >= 0xFFB0 && reg < 0xFFBB)
				return (ushort)Rnd.Next(0x10000); // a fresh challenge for the password answer
			if (table == dev.Hr && reg == 1052)
				return 1; // the parameter copies match
			return table[reg];
		}

		// Answer to one request (without CRC), or null for none.
		static List<byte> Answer(Slave dev, byte[] q, ref int newAddress)
		{
			var a = new List<byte> { q[0], q[1] };
			int fn = q[1], start = q[2] << 8 | q[3], count = q[4] << 8 | q[5];
			if (fn == 0x47)
				fn = 6; // ZMD register C0 (subcommand 16) or C1 (17)
			bool regs = fn == 3 || fn == 4 || fn == 6 || fn == 0x10 || fn == 0x46;
			if (!regs && fn != 1 && fn != 0x0F)
				return Error(a, 1);
			if (fn == 6)
				count = 1;
			// The sensor's own commands write the registers that function 04 reads.
			var table = fn == 4 || q[1] >= 0x46 ? dev.Ir : dev.Hr;
			for (int r = start; r < start + count; r++)
				if (regs ? !table.ContainsKey(r) : !dev.Co.ContainsKey(r))
					return Error(a, 2);
			switch (fn)
			{
				case 3: case 4:
					a.Add((byte)(2 * count));
					for (int r = start; r < start + count; r++)
					{
						ushort v = ReadReg(dev, table, r);
						a.Add((byte)(v >> 8));
						a.Add((byte)v);
					}
					return a;
				case 1:
					a.Add((byte)((count + 7) / 8));
					for (int i = 0; i < count; i += 8)
					{
						int bits = 0;
						for (int k = 0; k < 8 && i + k < count; k++)
							if (dev.Co[start + i + k]) bits |= 1 << k;
						a.Add((byte)bits);
					}
					return a;
				case 0x0F:
					for (int i = 0; i < count; i++)
						dev.Co[start + i] = (q[7 + i / 8] >> (i % 8) & 1) != 0;
					break;
				default: // 6, 0x10, 0x46
					for (int i = 0; i < count; i++)
					{
						int r = start + i;
						// 0x46 carries filler in bytes 16 to 19: the measured value stays.
						if (fn == 0x46 && (r == 8 || r == 9))
							continue;
						int p = fn == 6 ? 4 : 7 + 2 * i;
						ushort v = (ushort)(q[p] << 8 | q[p + 1]);
						table[r] = Array.IndexOf(Commands, r) >= 0 ? (ushort)0 : v;
						if (r == 0x0408)
							newAddress = v;
					}
					if (fn == 0x46)
						newAddress = q[7 + 2 * count - 1]; // the last byte is the bus address
					break;
			}
			for (int i = 2; i < 6; i++)
				a.Add(q[i]);
			return a;
		}

		static List<byte> Error(List<byte> a, byte code)
		{
			a[1] |= 0x80;
			a.Add(code);
			return a;
		}

		static void Main(string[] args)
		{
			for (int i = 1; i < args.Length; i++)
				LoadMap(args[i]);
			var port = new FileStream(args[0], FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1);
			var buf = new List<byte>();
			var chunk = new byte[512];
			DateTime last = DateTime.Now;
			Console.WriteLine("Device stand-in on " + args[0] + ": " + Slaves.Count + " device(s)");
			while (true)
			{
				int n;
				try { n = port.Read(chunk, 0, chunk.Length); }
				catch (IOException) { return; } // the line is gone
				if (n <= 0)
				{
					Thread.Sleep(20);
					continue;
				}
				// A pause longer than a frame gap drops an unfinished request.
				if ((DateTime.Now - last).TotalMilliseconds > 100)
					buf.Clear();
				last = DateTime.Now;
				for (int i = 0; i < n; i++)
					buf.Add(chunk[i]);
				int len;
				while ((len = FrameLength(buf)) > 0 && buf.Count >= len)
				{
					byte[] q = buf.GetRange(0, len).ToArray();
					buf.RemoveRange(0, len);
					Slave dev = Slaves.Find(d => d.Address == q[0]);
					if (Crc(q, len) != 0 || dev == null)
						continue; // a damaged frame or another address: no answer
					int newAddress = -1;
					List<byte> a = Answer(dev, q, ref newAddress);
					ushort crc = Crc(a.ToArray(), a.Count);
					a.Add((byte)crc);
					a.Add((byte)(crc >> 8));
					port.Write(a.ToArray(), 0, a.Count);
					port.Flush();
					if (newAddress > 0 && newAddress < 248)
						dev.Address = (byte)newAddress;
				}
			}
		}
	}
}
