// Database stand-in (not the real server): the byte level of one client connection.
// TDS packets (8-byte header, split at the packet size) and, when the client asks for MARS in
// its prelogin, the session layer (SMP) that carries several TDS sessions over one socket.
using System.Buffers.Binary;
using System.Net.Sockets;

namespace SqlServer;

sealed class Wire
{
    readonly Stream net;
    public bool Mars;          // the client asked for MARS in its prelogin
    bool smp;                  // ...and has started the session layer (its first SMP frame came)
    int peeked = -1;
    public int PacketSize = 4096;

    sealed class SmpSession { public uint RecvSeq, SendSeq, SendWindow = 4; public List<byte> Pending = new(); }
    readonly Dictionary<ushort, SmpSession> sessions = new();

    public Wire(Stream net) { this.net = net; }

    void ReadExact(byte[] buf, int off, int n)
    {
        if (peeked >= 0 && n > 0) { buf[off++] = (byte)peeked; n--; peeked = -1; }
        while (n > 0)
        {
            int r = net.Read(buf, off, n);
            if (r <= 0) throw new EndOfStreamException();
            off += r; n -= r;
        }
    }

    // One whole TDS message: (session, type, status of first packet, payload).
    public (ushort sid, byte type, byte status, byte[] data) ReadMessage()
    {
        var body = new MemoryStream();
        byte type = 0, status = 0; bool first = true;
        ushort sid = 0;
        while (true)
        {
            byte[] hdr = new byte[8];
            if (Mars && !smp && first && peeked < 0)
            {
                if ((peeked = net.ReadByte()) < 0) throw new EndOfStreamException();
                smp = peeked == 0x53;
            }
            sid = smp ? TakePending(hdr, 8, sid, first) : ReadPlain(hdr, 8);
            int len = BinaryPrimitives.ReadUInt16BigEndian(hdr.AsSpan(2));
            byte[] payload = new byte[len - 8];
            if (smp) TakePending(payload, payload.Length, sid, false); else ReadPlain(payload, payload.Length);
            if (first) { type = hdr[0]; status = hdr[1]; first = false; }
            body.Write(payload);
            if ((hdr[1] & 0x01) != 0) return (sid, type, status, body.ToArray());
        }
    }

    ushort ReadPlain(byte[] buf, int n) { ReadExact(buf, 0, n); return 0; }

    // Takes n bytes of one session's data; when anyOnStart, the first session with data serves.
    ushort TakePending(byte[] buf, int n, ushort sid, bool anySession)
    {
        while (true)
        {
            if (anySession)
            {
                foreach (var kv in sessions)
                    if (kv.Value.Pending.Count >= n) { sid = kv.Key; anySession = false; break; }
            }
            if (!anySession && sessions.TryGetValue(sid, out var s) && s.Pending.Count >= n)
            {
                s.Pending.CopyTo(0, buf, 0, n);
                s.Pending.RemoveRange(0, n);
                return sid;
            }
            ReadFrame();
        }
    }

    // Reads one SMP frame and files it: SYN opens a session, ACK widens our send window, DATA is queued.
    void ReadFrame()
    {
        byte[] h = new byte[16];
        ReadExact(h, 0, 16);
        if (h[0] != 0x53) throw new IOException("not an SMP frame");
        byte flags = h[1];
        ushort sid = BinaryPrimitives.ReadUInt16LittleEndian(h.AsSpan(2));
        int len = (int)BinaryPrimitives.ReadUInt32LittleEndian(h.AsSpan(4));
        uint seq = BinaryPrimitives.ReadUInt32LittleEndian(h.AsSpan(8));
        uint wnd = BinaryPrimitives.ReadUInt32LittleEndian(h.AsSpan(12));
        byte[] data = new byte[len - 16];
        ReadExact(data, 0, data.Length);
        if (!sessions.TryGetValue(sid, out var s)) sessions[sid] = s = new SmpSession();
        s.SendWindow = wnd;
        if (flags == 0x04) { sessions.Remove(sid); return; }
        if (flags == 0x08)
        {
            s.RecvSeq = seq;
            s.Pending.AddRange(data);
            SendSmp(0x02, sid, s, null);
        }
    }

    void SendSmp(byte flags, ushort sid, SmpSession s, byte[] data)
    {
        int len = 16 + (data?.Length ?? 0);
        byte[] f = new byte[len];
        f[0] = 0x53; f[1] = flags;
        BinaryPrimitives.WriteUInt16LittleEndian(f.AsSpan(2), sid);
        BinaryPrimitives.WriteUInt32LittleEndian(f.AsSpan(4), (uint)len);
        BinaryPrimitives.WriteUInt32LittleEndian(f.AsSpan(8), s.SendSeq);
        BinaryPrimitives.WriteUInt32LittleEndian(f.AsSpan(12), s.RecvSeq + 4);
        data?.CopyTo(f, 16);
        net.Write(f);
    }

    // Sends one TDS message, cut into packets of the agreed size.
    public void WriteMessage(ushort sid, byte type, byte[] data)
    {
        int max = PacketSize - 8, off = 0; byte id = 1;
        do
        {
            int n = Math.Min(max, data.Length - off);
            byte[] p = new byte[n + 8];
            p[0] = type; p[1] = (byte)(off + n >= data.Length ? 1 : 0);
            BinaryPrimitives.WriteUInt16BigEndian(p.AsSpan(2), (ushort)(n + 8));
            p[4] = 0; p[5] = 0x33; p[6] = id++; p[7] = 0;
            Array.Copy(data, off, p, 8, n);
            off += n;
            if (smp)
            {
                var s = sessions[sid];
                while (s.SendSeq + 1 > s.SendWindow) ReadFrame();
                s.SendSeq++;
                SendSmp(0x08, sid, s, p);
            }
            else net.Write(p);
        } while (off < data.Length);
        net.Flush();
    }
}
