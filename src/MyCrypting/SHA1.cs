using System;
using System.Runtime.InteropServices;

namespace MyCrypting

{
    public partial class SHA1
    {
        /// <summary>
        /// This structure will hold context information for the hashing
        /// operation
        /// </summary>
        public struct SHA1Context
        {
	        /// Message Digest  (= md_buffer) 
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 4, ArraySubType = UnmanagedType.U4)]
	        public UInt32[] intermediate_hash;

	        /// Message length in bits 
	        public UInt32 length_low;
	
	        /// Message length in bits 
	        public UInt32 length_high;
	
	        /// Index into message block array 
            public Int16 message_block_index;

            /// 512-bit message blocks 
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 64)]
            public byte[] message_block;

            /// Is the digest computed? 
            public byte Computed;

            /// Is the message digest corrupted? 
            public byte Corrupted;

        };
    }

}
