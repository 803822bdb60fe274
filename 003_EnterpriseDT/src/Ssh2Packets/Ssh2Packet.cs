/*
 * Represents an SSH binary packet: a 4-byte length, a padding-length byte, the payload, random
 * padding and an optional MAC. Outgoing packets come from CreateWithRandomPadding, may get a MAC
 * from ComputeMac, and are then encrypted by Encode or WriteTo. Incoming packets are parsed by
 * FromPlainStream from unencrypted bytes, or by FromDecryptedHead. FromDecryptedHead takes the
 * first block from readBuf as plain bytes, decrypts the rest from src and checks the MAC.
 */
namespace Ssh2Packets {
    using bh;
    using cd;
    using lo687Vu4LPafabcpcZd;
    using SLPgNcufKi17HSWCdi9;
    using System;
    using EnterpriseDT.Net.Ssh.Tallelio.SSHC;

    internal class Ssh2Packet {
        private const int MaxPacketLength = 0x80000;
        private int packetLength;
        private byte[] payload;
        private byte[] padding;
        private byte[] mac;

		internal byte[] GetPayload() {
            return this.payload;
        }

		internal void SetPayload(byte[] value) {
            this.payload = value;
        }

        /// <summary>
        /// The MAC input is the 4-byte sequence number followed by the unencrypted length, padding
        /// length, payload and padding. This must run before Encode, because Encode appends
        /// whatever mac holds at that moment.
        /// </summary>
        public void ComputeMac(MacAlgorithm m, int seqNum) {
            byte[] macInput = new byte[8 + this.packetLength];
            ByteUtil.fZRcyi5pjb(macInput, 0, seqNum);
            this.WriteHeader(macInput, 4, false);
            this.mac = m.QiIyULQJLRE(macInput);
        }

        public void WriteTo(PacketStream OS, PacketCipher c) {
            byte[] encoded = this.Encode(c);
            OS.Write(encoded, 0, encoded.Length);
            OS.Flush();
        }

        /// <summary>
        /// Only the first 4 + packetLength bytes are encrypted in place. The MAC is copied in
        /// afterwards, so it stays unencrypted at the end.
        /// </summary>
        public byte[] Encode(PacketCipher c) {
            int bodyLength = 4 + this.packetLength;
            byte[] encoded;
            if (this.mac != null) {
                encoded = new byte[bodyLength + this.mac.Length];
            } else {
                encoded = new byte[bodyLength];
            }
            this.WriteHeader(encoded, 0, false);
            if (c != null) {
                c.Encrypt(encoded, 0, bodyLength, encoded, 0);
            }
            if (this.mac != null) {
                Buffer.BlockCopy(this.mac, 0, encoded, bodyLength, this.mac.Length);
            }
            return encoded;
        }

        public void WriteHeader(byte[] buf, int offset, bool includeMAC) {
            ByteUtil.fZRcyi5pjb(buf, offset, this.packetLength);
            buf[4 + offset] = (byte) this.padding.Length;
            Buffer.BlockCopy(this.payload, 0, buf, 5 + offset, this.payload.Length);
            Buffer.BlockCopy(this.padding, 0, buf, (5 + offset) + this.payload.Length, this.padding.Length);
            if (includeMAC && (this.mac != null)) {
                Buffer.BlockCopy(this.mac, 0, buf, ((5 + offset) + this.payload.Length) + this.padding.Length, this.mac.Length);
            }
        }

        /// <summary>
        /// Padding starts at 11 minus the payload length modulo bs, and bs is added until it is at
        /// least 4. With bs 8 and a 20-byte payload, 11 - 4 = 7, so the packet is 4 + 1 + 20 + 7 =
        /// 32 bytes, a multiple of 8.
        /// </summary>
        public static Ssh2Packet CreateWithRandomPadding(byte[] plain, int bs, Random rnd) {
            Ssh2Packet packet = new Ssh2Packet();
            int paddingLength = (0xb - (plain.Length % bs));
            while (paddingLength < 4) {
                paddingLength += bs;
            }
            packet.padding = new byte[paddingLength];
            rnd.NextBytes(packet.padding);
            packet.payload = plain;
            packet.packetLength = 1 + plain.Length + packet.padding.Length;
            return packet;
        }

        public static Ssh2Packet FromPlainStream(byte[] plain, int offset) {
            Ssh2Packet packet = new Ssh2Packet();
            packet.packetLength = ByteUtil.ideciMV4XI(plain, offset);
            // The length must lie between 1 and 0x7FFFF, and the padding length between 4 and
            // packetLength - 1. Both checks happen before packetLength - 1 - padding sizes the
            // payload. For example, length 28 with padding 7 gives a 20-byte payload.
            if ((packet.packetLength <= 0) || (packet.packetLength >= 0x80000)) {
                throw new SSHException(string.Format("FromPlainStream: packet size {0} is invalid", packet.packetLength));
            }
            offset += 4;
            byte paddingLength = plain[offset++];
            if ((paddingLength < 4) || (paddingLength > (packet.packetLength - 1))) {
                throw new SSHException(string.Format("FromPlainStream: padding length {0} is invalid", paddingLength));
            }
            if ((plain.Length - offset) < ((packet.packetLength - 1) - paddingLength)) {
                throw new SSHException(string.Format("FromPlainStream: packet size {0} is invalid", packet.packetLength));
            }
            packet.payload = new byte[(packet.packetLength - 1) - paddingLength];
            Buffer.BlockCopy(plain, offset, packet.payload, 0, packet.payload.Length);
            return packet;
        }

        public static Ssh2Packet FromDecryptedHead(byte[] readBuf, byte[] src, int start, PacketCipher c, int seqNum, MacAlgorithm m) {
            Ssh2Packet packet = new Ssh2Packet();
            packet.packetLength = ByteUtil.ideciMV4XI(readBuf, 0);
            if ((packet.packetLength <= 0) || (packet.packetLength >= 0x80000)) {
                throw new SSHException(string.Format("FromDecryptedHead: packet size {0} is invalid", packet.packetLength));
            }
            PacketWriters.PacketWriter writer = new PacketWriters.PacketWriter();
            writer.Lh8Ff0A8Ut(seqNum);
            writer.no(readBuf);
            // The code treats BlockSize - 4 packet bytes as already present in readBuf after the
            // length field. With a block size of 16 and a length of 60, another 60 - 12 = 48 bytes
            // are decrypted from src.
            if (packet.packetLength > (c.BlockSize - 4)) {
                byte[] remainder = new byte[packet.packetLength - (c.BlockSize - 4)];
                c.Decrypt(src, start, remainder.Length, remainder, 0);
                start += remainder.Length;
                writer.no(remainder);
            }
            byte[] decrypted = writer.ZWbFbfRsQh();
            // decrypted holds the sequence number at bytes 0-3, the length at 4-7 and the padding
            // length at byte 8, so the payload starts at offset 9. This is the same layout
            // ComputeMac builds.
            int paddingLength = decrypted[8];
            if ((paddingLength < 4) || (paddingLength > (decrypted.Length - 9))) {
                throw new SSHException("FromDecryptedHead: padding length is invalid");
            }
            byte[] body = new byte[decrypted.Length - 9 - paddingLength];
            Buffer.BlockCopy(decrypted, 9, body, 0, body.Length);
            packet.payload = body;
            if (m != null) {
                packet.mac = m.QiIyULQJLRE(decrypted);
                // Hrycz7ADsx receives the computed MAC and src at the position just past the
                // decrypted bytes, and any non-zero result throws MAC Error.
                if (ByteUtil.Hrycz7ADsx(packet.mac, 0, src, start, m.T07yUS02Ca5()) != 0) {
                    throw new SSHException("MAC Error");
                }
            }
            return packet;
        }

    }
}
