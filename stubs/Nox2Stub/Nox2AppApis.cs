// Stand-in for the Nox2 USB key and its .NET library: the keys plugged in are simulated from the
// environment variable NOX2_KEYS ("UID=open code" for each key, ';' between keys).
using System;
using System.Collections.Generic;
using System.Text;

namespace Nox2DotNet2Lib
{
	/// <summary>
	/// The key's calls as the demos make them: 0 is success, any other return is failure, and
	/// NoxGetLastError gives the code of the last failure. All instances share one set of keys,
	/// whose memory and storage last as long as the process.
	/// </summary>
	public class Nox2AppApis
	{
		private const int ErrNoKey = 1;
		private const int ErrBadHandle = 2;
		private const int ErrWrongCode = 3;
		private const int ErrNotOpen = 4;
		private const int ErrOutOfRange = 5;

		internal const int MaxKeys = 8;
		internal const int UidSize = 32;
		internal const int MemSize = 8;
		internal const int StorageSize = 128;

		private class Key
		{
			public string Uid;
			public string Code;
			public bool Open;
			public byte[] Mem = new byte[MemSize];
			public byte[] Storage = new byte[StorageSize];
		}

		// A handle is the key's index in this list plus one; a key keeps its handle once found.
		private static readonly List<Key> keys = new List<Key>();
		private static int lastError;

		private static int Fail(int error)
		{
			lastError = error;
			return error;
		}

		private static Key Find(int handle)
		{
			return (handle >= 1 && handle <= keys.Count) ? keys[handle - 1] : null;
		}

		/// <summary>
		/// Reads NOX2_KEYS anew and writes one handle per key into handles, at most MaxKeys, and
		/// the count into count[0]. The demos pass -1 to find every key.
		/// </summary>
		public int NoxFind(int id, int[] handles, int[] count)
		{
			int found = 0;
			foreach (string entry in (Environment.GetEnvironmentVariable("NOX2_KEYS") ?? "").Split(';')) {
				int eq = entry.IndexOf('=');
				if (eq <= 0 || found == MaxKeys) {
					continue;
				}
				string uid = entry.Substring(0, eq);
				int index = keys.FindIndex(k => k.Uid == uid);
				if (index < 0) {
					index = keys.Count;
					keys.Add(new Key { Uid = uid });
				}
				keys[index].Code = entry.Substring(eq + 1);
				handles[found++] = index + 1;
			}
			count[0] = found;
			return found == 0 ? Fail(ErrNoKey) : 0;
		}

		/// <summary>Writes the key's UID as text into the first UidSize bytes of uid, the rest zero.</summary>
		public int NoxGetUID(int handle, sbyte[] uid)
		{
			Key key = Find(handle);
			if (key == null) {
				return Fail(ErrBadHandle);
			}
			byte[] text = Encoding.ASCII.GetBytes(key.Uid);
			for (int i = 0; i < UidSize; ++i) {
				uid[i] = (sbyte)(i < text.Length ? text[i] : 0);
			}
			return 0;
		}

		public int NoxOpen(int handle, string code)
		{
			Key key = Find(handle);
			if (key == null) {
				return Fail(ErrBadHandle);
			}
			if (code != key.Code) {
				return Fail(ErrWrongCode);
			}
			key.Open = true;
			return 0;
		}

		private static int Copy(int handle, bool toKey, bool storage, int offset, byte[] buf, int length)
		{
			Key key = Find(handle);
			if (key == null) {
				return Fail(ErrBadHandle);
			}
			if (!key.Open) {
				return Fail(ErrNotOpen);
			}
			byte[] area = storage ? key.Storage : key.Mem;
			if (offset < 0 || length > buf.Length || offset + length > area.Length) {
				return Fail(ErrOutOfRange);
			}
			if (toKey) {
				Array.Copy(buf, 0, area, offset, length);
			} else {
				Array.Copy(area, offset, buf, 0, length);
			}
			return 0;
		}

		/// <summary>Writes the whole of data at offset into the key's storage.</summary>
		public int NoxWriteStorage(int handle, int offset, byte[] data)
		{
			return Copy(handle, true, true, offset, data, data.Length);
		}

		/// <summary>Fills the whole of data from the key's storage at offset.</summary>
		public int NoxReadStorage(int handle, int offset, byte[] data)
		{
			return Copy(handle, false, true, offset, data, data.Length);
		}

		/// <summary>Writes the first MemSize bytes of data into the key's memory.</summary>
		public int NoxWriteMem(int handle, byte[] data)
		{
			return Copy(handle, true, false, 0, data, MemSize);
		}

		/// <summary>Fills the first MemSize bytes of data from the key's memory.</summary>
		public int NoxReadMem(int handle, byte[] data)
		{
			return Copy(handle, false, false, 0, data, MemSize);
		}

		public int NoxClose(int handle)
		{
			Key key = Find(handle);
			if (key == null) {
				return Fail(ErrBadHandle);
			}
			key.Open = false;
			return 0;
		}

		public int NoxGetLastError()
		{
			return lastError;
		}
	}
}
