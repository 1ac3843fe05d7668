// Stand-in for the interop class of the Nox2 key's COM library: it hands each call on to the
// Nox2AppApis stand-in, so that both libraries drive the same simulated keys.
using System;
using Nox2DotNet2Lib;

namespace NOX2APPILib
{
	/// <summary>
	/// The COM-style calls: each buffer comes as its first element by reference, and the whole
	/// buffer is read or written through it, as the native library does.
	/// </summary>
	public unsafe class Nox2AppClass
	{
		private const int StorageBlock = 64;

		private Nox2AppApis apis = new Nox2AppApis();

		public int NoxFind(int id, ref int handles, ref int count)
		{
			int[] found = new int[Nox2AppApis.MaxKeys];
			int[] foundCount = new int[1];
			int ret = apis.NoxFind(id, found, foundCount);
			count = foundCount[0];
			fixed (int* p = &handles) {
				for (int i = 0; i < count; ++i) {
					p[i] = found[i];
				}
			}
			return ret;
		}

		public int NoxGetUID(int handle, ref byte uid)
		{
			sbyte[] text = new sbyte[Nox2AppApis.UidSize];
			int ret = apis.NoxGetUID(handle, text);
			return Out(ret, Array.ConvertAll(text, c => (byte)c), ref uid);
		}

		public int NoxOpen(int handle, string code)
		{
			return apis.NoxOpen(handle, code);
		}

		private static byte[] In(ref byte first, int length)
		{
			byte[] buf = new byte[length];
			fixed (byte* p = &first) {
				for (int i = 0; i < length; ++i) {
					buf[i] = p[i];
				}
			}
			return buf;
		}

		private static int Out(int ret, byte[] buf, ref byte first)
		{
			fixed (byte* p = &first) {
				for (int i = 0; i < buf.Length && ret == 0; ++i) {
					p[i] = buf[i];
				}
			}
			return ret;
		}

		public int NoxWriteStorage(int handle, int offset, ref byte data)
		{
			return apis.NoxWriteStorage(handle, offset, In(ref data, StorageBlock));
		}

		public int NoxReadStorage(int handle, int offset, ref byte data)
		{
			byte[] buf = new byte[StorageBlock];
			return Out(apis.NoxReadStorage(handle, offset, buf), buf, ref data);
		}

		public int NoxWriteMem(int handle, ref byte data)
		{
			return apis.NoxWriteMem(handle, In(ref data, Nox2AppApis.MemSize));
		}

		public int NoxReadMem(int handle, ref byte data)
		{
			byte[] buf = new byte[Nox2AppApis.MemSize];
			return Out(apis.NoxReadMem(handle, buf), buf, ref data);
		}

		public int NoxClose(int handle)
		{
			return apis.NoxClose(handle);
		}

		public int NoxGetLastError()
		{
			return apis.NoxGetLastError();
		}
	}
}
