using System;

namespace MyCrypting
{
    public partial class SHA1
    {
		private static uint SHA1CircularShift(int bits, uint wordToShift)
		{
            return ((wordToShift) << (bits)) | ((wordToShift) >> (32-(bits)));
		}

		/// <summary>
        /// This function must be called to initialize a context.  It
        /// must be called before any call to "SHA1Input".
        /// </summary>
        /// <param name="Context">Context buffer</param>
        public static int SHA1Reset(ref SHA1Context Context)
        {
            if (Context.Equals(null))
            {
                return 1;
            }

            Context.length_low=0;
            Context.length_high=0;
            Context.message_block_index=0;
            Context.intermediate_hash = new uint[5];
            Context.message_block = new byte[64];

            Context.intermediate_hash[0] = 0x67452301;
            Context.intermediate_hash[1] = 0xefcdab89;
            Context.intermediate_hash[2] = 0x98badcfe;
            Context.intermediate_hash[3] = 0x10325476;
            Context.intermediate_hash[4] = 0xc3d2e1f0;
            Context.Computed = 0;
            Context.Corrupted = 0;

            return 0;
        }

            /// <summary>
            /// This function hashes the 512 bits held in the context's message block.
            /// </summary>
            /// <param name="Context">Context</param>
        private static int SHA1ProcessMessageBlock(ref SHA1Context Context)
        {   /// Constants defined in SHA-1   
            uint[] K = new uint[4];	/// Array of constants used

            K[0] = 0x5A827999;
            K[1] = 0x6ED9EBA1;
            K[2] = 0x8F1BBCDC;
            K[3] = 0xCA62C1D6;

            uint[] W = new uint[80];	/// 80 word message buffer

            uint	temp;
            
            int t;
            /// Word sequence
            for (t = 0; t < 16; t++)
            {
                W[t] = (uint)Context.message_block[(t<<2)+3];
                W[t] |= ((uint)(Context.message_block[(t<<2)+2])<<8);
                W[t] |= ((uint)(Context.message_block[(t<<2)+1])<<16);
                W[t] |= ((uint)(Context.message_block[t<<2])<<24);
            }

            /// Remainder of the block
            for(t = 16; t < 80; t++)
            {
                W[t] = SHA1CircularShift(1,W[t-3] ^ W[t-8] ^ W[t-14] ^ W[t-16]);
            }

            uint A = Context.intermediate_hash[0];
            uint B = Context.intermediate_hash[1];
            uint C = Context.intermediate_hash[2];
            uint D = Context.intermediate_hash[3];
            uint E = Context.intermediate_hash[4];

            for(t = 0; t < 20; t++)
            {
                temp = SHA1CircularShift(5,A) + ((B & C) | ((~B) & D)) + E + W[t] + K[0];
                E = D;
                D = C;
                C = SHA1CircularShift(30,B);
                B = A;
                A = temp;
            }

            for(t = 20; t < 40; t++)
            {
                temp =  SHA1CircularShift(5,A) + (B ^ C ^ D) + E + W[t] + K[1];
                E = D;
                D = C;
                C = SHA1CircularShift(30,B);
                B = A;
                A = temp;
            }

            for(t = 40; t < 60; t++)
            {
	            temp = SHA1CircularShift(5,A) + ((B & C) | (B & D) | (C & D)) + E + W[t] + K[2];
	            E = D;
	            D = C;
	            C = SHA1CircularShift(30,B);
	            B = A;
	            A = temp;
            }

            for(t = 60; t < 80; t++)
            {
                temp = SHA1CircularShift(5,A) + (B ^ C ^ D) + E + W[t] + K[3];
                E = D;
                D = C;
                C = SHA1CircularShift(30,B);
                B = A;
                A = temp;
            }
            Context.intermediate_hash[0] += A;
            Context.intermediate_hash[1] += B;
            Context.intermediate_hash[2] += C;
            Context.intermediate_hash[3] += D;
            Context.intermediate_hash[4] += E;
            Context.message_block_index = 0;

            return 0;
        }

        /// <summary>
        /// This function pads the message, appends its length and
        /// processes the final block.
        /// </summary>
        /// <param name="Context"></param>
        private static int SHA1PadMessage(ref SHA1Context Context)
        {
            /// 
            /// Check to see if the current message block is too small to hold
            /// the initial padding bits and length.  If so, we will pad the
            /// block, process it, and then continue padding into a second
            /// block.
            /// 
            if (Context.message_block_index > 55)
            {
                Context.message_block[Context.message_block_index++] = 0x80;
                while(Context.message_block_index < 64)
                {
                    Context.message_block[Context.message_block_index++] = 0;
                }

                SHA1ProcessMessageBlock(ref Context);

                while(Context.message_block_index < 56)
                {
                    Context.message_block[Context.message_block_index++] = 0;
                }
            }
            else
            {
                Context.message_block[Context.message_block_index++] = 0x80;
                while(Context.message_block_index < 56)
                {
                    Context.message_block[Context.message_block_index++] = 0;
                }
            }

            /// Store the message length as the last 8 octets 
            Context.message_block[56] = (byte)(Context.length_high >> 24);
            Context.message_block[57] = (byte)(Context.length_high >> 16);
            Context.message_block[58] = (byte)(Context.length_high >> 8);
            Context.message_block[59] = (byte)(Context.length_high);
            Context.message_block[60] = (byte)(Context.length_low >> 24);
            Context.message_block[61] = (byte)(Context.length_low >> 16);
            Context.message_block[62] = (byte)(Context.length_low >> 8);
            Context.message_block[63] = (byte)(Context.length_low);

            SHA1ProcessMessageBlock(ref Context);

            return 0;
        }

        public static int SHA1Input(ref SHA1Context Context, byte[] messageArray)
        {
            int length;
            int i=0;

            if(Context.Equals(null))
            {
                return 1;
            }

            if(Context.Computed == 1)
            {
                Context.Corrupted = 1;

                return 1;
            }

            if(Context.Corrupted == 1)
            {
                return 1;
            }

            length = messageArray.Length;
            
            while(length-- != 0 && Context.Corrupted == 0)
            {
                Context.message_block[Context.message_block_index++] = messageArray[i++];

                Context.length_low += 8;
                if (Context.length_low == 0)
                {
                    Context.length_high++;
                    if (Context.length_high == 0)
                    {
                        /// Message is too long 
                        Context.Corrupted = 1;
                    }
                }

                if (Context.message_block_index == 64)
                {
                    SHA1ProcessMessageBlock(ref Context);
                }

            }

            return 0;
        }

        /// <summary>
        /// This function will return the 160-bit message digest into the
		///	MessageDigest array provided by the caller.
	    ///	NOTE: The first octet of hash is stored in the 0th element,
	    ///	      the last octet of hash in the 19th element.
        /// </summary>
        /// <param name="Context">context</param>
        /// <param name="messageDigest">message digest</param>
        public static int SHA1Result(ref SHA1Context Context, ref byte[] messageDigest)
        {
            int i;

            if (Context.Equals(null) || messageDigest.Equals(null)) 
            { 
                return 1;
            }

            // Check for any corruptions that could have occured during Processing
            if (Context.Corrupted == 1)
            {
                return 1;
            }
            // Check for computed - if so, just return
            if (Context.Computed == 0)
	        {
                SHA1PadMessage(ref Context);

                // message may be sensitive, clear it out
	            for(i = 0; i < 64; ++i ) { Context.message_block[i] = 0; }
                Context.length_low = 0;    /// and clear length
                Context.length_high = 0;
                Context.Computed = 1;
	        }

            for(i = 0; i < 20; ++i)
            {
                messageDigest[i] = (byte)(Context.intermediate_hash[i>>2] >> 8 * ( 3 - (i & 0x03) ));
            }

            return 0;
        }
    }
}
