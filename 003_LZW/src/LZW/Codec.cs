/*
 * Compresses and expands byte streams with a 15-bit LZW dictionary, either file to file or from
 * one MemoryStream into a new one. The compressors grow a hashed dictionary of (prefix code,
 * appended byte) pairs located by FindMatch, and pass codes to OutputCode, which packs them high
 * bits first into bytes. The expanders read codes back through InputCode and rebuild strings with
 * DecodeString, keeping the dictionary indexed directly by code. All four public methods share the
 * instance's tables, bit buffers and stream fields, so one instance runs one operation at a time.
 */
using System;

namespace LZW
{
    using System.IO;
    using System.Diagnostics;

    public class Codec
    {
        #region Constants ...
        private const string cMyClass = "Codec.";

        /// <summary>
        /// Every code takes exactly 15 bits. Codes 0-255 are literal bytes and codes from 256
        /// upward are dictionary entries.
        /// </summary>
        private const int BITS = 15;

        private const int HASHING_SHIFT = 5;
        /// <summary>
        /// MAX_VALUE (32767, the largest 15-bit value) is never assigned to a string; it is written
        /// as the end marker. MAX_CODE (32766) is the last code given out, after which the
        /// dictionary stops growing but coding continues.
        /// </summary>
        private const int MAX_VALUE = 32767;
        private const int MAX_CODE = (MAX_VALUE - 1);
        /// <summary>
        /// The hash table has roughly twice as many slots as there can be dictionary entries, which
        /// keeps probe chains in FindMatch short.
        /// </summary>
        private const int TABLE_SIZE = 65521;

        /// <summary>
        /// Size of the decode stack, and therefore the longest string one code may expand to.
        /// </summary>
        private const int NMAX = MAX_VALUE;
        #endregion


        #region Class variables ...
        
        /// <summary>
        /// Unread input bits sit left-aligned from bit 31, and m_nInputBitCount says how many of
        /// them are valid.
        /// </summary>
        private int m_nInputBitCount;
        private uint m_nInputBitBuffer;

        /// <summary>
        /// Pending output bits sit at the top of m_nOutputBitBuffer until a whole byte can be
        /// written.
        /// </summary>
        private uint m_nOutputBitCount;
        private uint m_nOutputBitBuffer;

        /// <summary>
        /// Compression uses these arrays as one hash table indexed through FindMatch, with
        /// UInt32.MaxValue in m_pCodeValue marking a free slot. Expansion reuses m_pPrefixCode and
        /// m_pAppendChar indexed directly by code.
        /// </summary>
        private uint[] m_pCodeValue;
        private uint[] m_pPrefixCode;
        private byte[] m_pAppendChar;

        /// <summary>
        /// Streams of the current operation; the helper methods read and write them without taking
        /// them as parameters.
        /// </summary>
        private Stream m_fInputFile;
        private Stream m_fOutputFile;

        #endregion


        #region Lib ...
        public Codec()
        {
            m_pCodeValue = new uint[TABLE_SIZE];
            m_pPrefixCode = new uint[TABLE_SIZE];
            m_pAppendChar = new byte[TABLE_SIZE];
        }
        #endregion


        #region Compression - Expansion ...
        /// <summary>
        /// Compresses InStream from its current position to its end into a new MemoryStream. The
        /// loop holds the code of the longest known string so far. While that string plus the next
        /// byte is already in the dictionary, it keeps extending; otherwise it stores the extension
        /// as a new code, emits the current code and restarts from the single byte. The returned
        /// stream is left positioned after its last byte, so a reader must rewind it.
        /// </summary>
        public MemoryStream CompressMemoryStream(MemoryStream InStream)
        {

            try
            {
                int i;
                int nNextCode;
                int nCharacter;
                int nStringCode;
                int nIndex;
                m_nOutputBitCount = 0;

                m_nOutputBitBuffer = 0;
                // The table is emptied on every call, because entries from an earlier run would
                // otherwise match strings of this input.
                for (i = 0; i < TABLE_SIZE; i++)
                    m_pCodeValue[i] = UInt32.MaxValue;
                m_fInputFile = InStream;
                m_fOutputFile = new MemoryStream();
                // Codes below 256 stand for single bytes, so new strings start at 256.
                nNextCode = 256;

                /* Start with the first symbol */
                nStringCode = m_fInputFile.ReadByte();
                int n;
                while ((n = m_fInputFile.ReadByte()) != -1)
                {
                    nCharacter = n;
                    nIndex = FindMatch(nStringCode, nCharacter);
                    // Example: after 'A' then 'B', FindMatch(65, 66) starts at slot (66 << 5) ^ 65
                    // = 2177. If that slot is free, the pair gets code 256, code 65 is written and
                    // 'B' becomes the current string.
                    if (m_pCodeValue[nIndex] != UInt32.MaxValue)
                    {
                        nStringCode = (int)m_pCodeValue[nIndex];
                    }
                    else
                    {
                        // Once code 32766 has been given out, no entries are added, but the
                        // current code is still written, so coding continues with the fixed
                        // dictionary.
                        if (nNextCode <= MAX_CODE)
                        {
                            m_pCodeValue[nIndex] = (uint)nNextCode++;
                            m_pPrefixCode[nIndex] = (uint)nStringCode;
                            m_pAppendChar[nIndex] = (byte)nCharacter;
                        }
                        OutputCode(nStringCode);
                        nStringCode = nCharacter;
                    }
                }



                /* End of Stream reached, send the rest of the stream */
                OutputCode(nStringCode);
                // The end marker tells the expander to stop. The extra zero code pushes the
                // marker's leftover bits out of the bit buffer, since OutputCode writes only whole
                // bytes.
                OutputCode(MAX_VALUE);
                OutputCode(0);
            }
            catch (System.Exception ex)
            {
                Trace.WriteLine(cMyClass + "CompressMemoryStream Err " + ex.Message);
                throw;
            }

            return (MemoryStream)m_fOutputFile;

        }



        /// <summary>
        /// Same algorithm as CompressMemoryStream, but reads SrcFileName and writes DestFileName.
        /// Both files are closed in the finally block, and failures are traced and rethrown, so any
        /// normal return is true.
        /// </summary>
        public bool Compress(String SrcFileName,
                string DestFileName)
        {

            bool bRetVal = false;

            try
            {

                int i;
                int nNextCode;
                int nCharacter;
                int nStringCode;
                int nIndex;
                m_nOutputBitCount = 0;

                m_nOutputBitBuffer = 0;
                for (i = 0; i < TABLE_SIZE; i++)
                    m_pCodeValue[i] = UInt32.MaxValue;
                m_fInputFile = null;
                m_fOutputFile = null;
                m_fInputFile = File.OpenRead(SrcFileName);
                m_fOutputFile = File.Create(DestFileName);
                nNextCode = 256;

                /* Start with the first symbol */
                nStringCode = m_fInputFile.ReadByte();
                int n;
                while ((n = m_fInputFile.ReadByte()) != -1)
                {
                    nCharacter = n;
                    nIndex = FindMatch(nStringCode, nCharacter);
                    if (m_pCodeValue[nIndex] != UInt32.MaxValue)
                    {
                        nStringCode = (int)m_pCodeValue[nIndex];
                    }
                    else
                    {
                        if (nNextCode <= MAX_CODE)
                        {
                            m_pCodeValue[nIndex] = (uint)nNextCode++;
                            m_pPrefixCode[nIndex] = (uint)nStringCode;
                            m_pAppendChar[nIndex] = (byte)nCharacter;
                        }
                        OutputCode(nStringCode);
                        nStringCode = nCharacter;
                    }
                }



                /* End of Stream reached, send the rest of the stream */
                OutputCode(nStringCode);
                OutputCode(MAX_VALUE);
                OutputCode(0);

                bRetVal = true;
            }
            catch (System.Exception ex)
            {
                Trace.WriteLine(cMyClass + "Compress Err " + ex.Message);
                throw;
            }
            finally
            {
                if (m_fInputFile != null)
                    m_fInputFile.Close();
                if (m_fOutputFile != null)
                {
                    try
                    {
                        m_fOutputFile.Flush();
                    }
                    finally
                    {
                        m_fOutputFile.Close();
                    }
                }
            }

            return (bRetVal);
        }



        /// <summary>
        /// Expands compressor output into a new MemoryStream, reading from InStream's current
        /// position until the end marker. Each code is decoded against the dictionary rebuilt so
        /// far. After its string is written, the previous code plus the first byte of this string
        /// becomes the next entry, in the same order the compressor created them. The returned
        /// stream is positioned at its end.
        /// </summary>
        public MemoryStream ExpandMemoryStream(MemoryStream InStream)
        {

            try
            {
                m_nInputBitCount = 0;
                m_nInputBitBuffer = 0;

                byte[] pDecodeStack = new byte[NMAX];
                uint nNextCode = 256;
                int nDecodeStackEnd = 0;

                m_fInputFile = InStream;
                m_fOutputFile = new MemoryStream();
                // An end marker as the first code means empty input. Otherwise the first code is
                // a one-byte string, because the compressor's dictionary starts empty, so it is
                // written directly as a byte.
                uint nNewCode = InputCode();
                if (nNewCode == MAX_VALUE)
                    return (MemoryStream)m_fOutputFile;
                byte cChar = (byte)nNewCode;

                m_fOutputFile.WriteByte((byte)nNewCode);

                uint nCode;
                while ((nCode = InputCode()) != MAX_VALUE)
                {
                    // A code not yet defined can only be the one about to be created: the previous
                    // string plus its own first byte. Example: if the previous code decodes to
                    // "AB", the unknown code is "ABA". It is built by putting 'A' (cChar) at the
                    // bottom of the stack and decoding "AB" above it.
                    if (nCode >= nNextCode)
                    {
                        pDecodeStack[0] = cChar;
                        nDecodeStackEnd = DecodeString(pDecodeStack, nNewCode, 1);
                    }
                    else
                    {
                        nDecodeStackEnd = DecodeString(pDecodeStack, nCode, 0);
                    }
                    // DecodeString leaves the string reversed, with its first byte on top. That
                    // byte is kept for the next dictionary entry, and the stack is popped from the
                    // top so the bytes come out in order.
                    cChar = pDecodeStack[nDecodeStackEnd];

                    while (nDecodeStackEnd >= 0)
                        m_fOutputFile.WriteByte(pDecodeStack[nDecodeStackEnd--]);

                    // One entry is added per code read, in code order, so the numbers match those
                    // the compressor assigned; growth stops at MAX_CODE on both sides.
                    if (nNextCode <= MAX_CODE)
                    {
                        m_pPrefixCode[nNextCode] = (uint)nNewCode;
                        m_pAppendChar[nNextCode] = cChar;
                        nNextCode += 1;
                    }

                    nNewCode = nCode;
                }
            }
            catch (System.Exception ex)
            {
                Trace.WriteLine(cMyClass + "ExpandMemoryStream Err " + ex.Message);
                throw;
            }

            return (MemoryStream)m_fOutputFile;
        }



        /// <summary>
        /// File-to-file version of ExpandMemoryStream with the same decoding loop. Both files are
        /// closed in the finally block, and errors are traced and rethrown, so a normal return
        /// gives true.
        /// </summary>
        public bool Expand(String SrcFileName,
                string DestFileName)
        {
            bool bRetVal = false;
            try
            {
                m_nInputBitCount = 0;
                m_nInputBitBuffer = 0;

                byte[] pDecodeStack = new byte[NMAX];
                uint nNextCode = 256;
                int nDecodeStackEnd = 0;

                m_fInputFile = null;
                m_fOutputFile = null;
                m_fInputFile = File.OpenRead(SrcFileName);
                m_fOutputFile = File.Create(DestFileName);
                uint nNewCode = InputCode();
                if (nNewCode == MAX_VALUE)
                    return (true);
                byte cChar = (byte)nNewCode;

            m_fOutputFile.WriteByte((byte)nNewCode);

                uint nCode;
                while ((nCode = InputCode()) != MAX_VALUE)
                {
                    if (nCode >= nNextCode)
                    {
                        pDecodeStack[0] = cChar;
                        nDecodeStackEnd = DecodeString(pDecodeStack, nNewCode, 1);
                    }
                    else
                    {
                        nDecodeStackEnd = DecodeString(pDecodeStack, nCode, 0);
                    }
                    cChar = pDecodeStack[nDecodeStackEnd];

                    while (nDecodeStackEnd >= 0)
                        m_fOutputFile.WriteByte(pDecodeStack[nDecodeStackEnd--]);

                    if (nNextCode <= MAX_CODE)
                    {
                        m_pPrefixCode[nNextCode] = (uint)nNewCode;
                        m_pAppendChar[nNextCode] = cChar;
                        nNextCode += 1;
                    }

                    nNewCode = nCode;
                }
                bRetVal = true;
            }
            catch (System.Exception ex)
            {
                Trace.WriteLine(cMyClass + "Expand Err " + ex.Message);
                throw;
            }
            finally
            {
                if (m_fInputFile != null)
                    m_fInputFile.Close();
                if (m_fOutputFile != null)
                {
                    try
                    {
                        m_fOutputFile.Flush();
                    }
                    finally
                    {
                        m_fOutputFile.Close();
                    }
                }
            }
            return (bRetVal);
        }
        #endregion


        #region Lib ...
        /// <summary>
        /// Returns the hash slot for the string "prefix code nHashPrefix followed by byte
        /// nHashCharacter": either the slot already holding that pair, or the first free slot on
        /// its probe path. The start index XORs the byte shifted left by five with the prefix.
        /// Collisions step down by TABLE_SIZE minus the start index, wrapping below zero. Example:
        /// prefix 65 and byte 66 start at 2177 with step 63344, so the next probe is 2177 - 63344 +
        /// 65521 = 4354.
        /// </summary>
        int FindMatch(int nHashPrefix, int nHashCharacter)
        {
            int nIndex;
            int nOffset;

            nIndex = (nHashCharacter << HASHING_SHIFT) ^ nHashPrefix;
            // A start index of zero would give a step equal to the table size, which wraps
            // straight back to slot zero, so a step of one is used instead.
            if (nIndex == 0)
                nOffset = 1;
            else
                nOffset = TABLE_SIZE - nIndex;
            for (; ; )
            {
                // A free slot is returned too; the caller tells the two cases apart by testing
                // m_pCodeValue for UInt32.MaxValue.
                if (m_pCodeValue[nIndex] == UInt32.MaxValue)
                    return (nIndex);
                if ((m_pPrefixCode[nIndex] == nHashPrefix) && (m_pAppendChar[nIndex] == nHashCharacter))
                    return (nIndex);
                nIndex -= nOffset;
                if (nIndex < 0)
                    nIndex += TABLE_SIZE;
            }
        }


        /// <summary>
        /// Writes the string for nCode into pszBuffer from Offset upward, last byte first, by
        /// following prefix links until a literal below 256 remains. It returns the index of that
        /// literal, which is the string's first byte. Example: if 256 is 'A' plus 'B' and 257 is
        /// 256 plus 'C', decoding 257 from offset 0 stores 'C', 'B', 'A' and returns 2. Chains
        /// longer than NMAX raise an ApplicationException.
        /// </summary>
        int DecodeString(byte[] pszBuffer, uint nCode, int Offset)
        {

            int nStackPointer = Offset;

            try
            {
                while (nCode > 255)
                {
                    pszBuffer[nStackPointer] = m_pAppendChar[nCode];
                    nCode = m_pPrefixCode[nCode];
                    if (nStackPointer++ >= NMAX)
                    {
                        throw new ApplicationException("Fatal error during code expansion");
                    }
                }
                pszBuffer[nStackPointer] = (byte)nCode;
            }
            catch (System.Exception ex)
            {
                Trace.WriteLine("Error " + ex.Message);
                throw;
            }

            return (nStackPointer);
        }



        /// <summary>
        /// Returns the next 15-bit code. Whole bytes are loaded under the held bits while at most
        /// 24 bits are held, so at least 25 are available. The top 15 bits form the code and are
        /// shifted out. Example: starting empty, four bytes are read (32 bits), one code is taken
        /// and 17 bits remain for the next call.
        /// </summary>
        uint InputCode()
        {


            uint iReturnValue = 0;
            try
            {
                while (m_nInputBitCount <= 24)
                {
                    uint nNextByte = (uint)m_fInputFile.ReadByte();

                    m_nInputBitBuffer |= nNextByte << (24 - m_nInputBitCount);
                    m_nInputBitCount += 8;
                }
                iReturnValue = m_nInputBitBuffer >> ((32 - BITS));
                m_nInputBitBuffer <<= BITS;
                m_nInputBitCount -= BITS;

            }
            catch (System.Exception ex)
            {
                Trace.WriteLine("Error " + ex.Message);
                throw;
            }

            return (iReturnValue);
        }



        /// <summary>
        /// Places the 15-bit nCode just below the bits already pending and writes every complete
        /// byte from the top. Example: from an empty buffer the first code fills bits 31 to 17, one
        /// byte is written and 7 bits stay. The next code goes below those 7, making 22 bits, so
        /// two bytes are written and 6 remain.
        /// </summary>
        void OutputCode(int nCode)
        {
            try
            {
                m_nOutputBitBuffer |= (uint)(nCode << (32 - BITS) - (int)m_nOutputBitCount);
                m_nOutputBitCount += BITS;
                while (m_nOutputBitCount >= 8)
                {
                    m_fOutputFile.WriteByte((byte)(m_nOutputBitBuffer >> 24));

                    m_nOutputBitBuffer <<= 8;
                    m_nOutputBitCount -= 8;
                }
            }
            catch (System.Exception ex)
            {
                Trace.WriteLine("Error " + ex.Message);
                throw;
            }
        }
        #endregion
    }
}
