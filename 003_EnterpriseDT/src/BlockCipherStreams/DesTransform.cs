/*
 * Adapts a DesCipher to the IBlockTransform interface: each constructor makes a new cipher and
 * loads the key into it, and both block calls pass their arguments straight through to that
 * cipher.
 */
namespace BlockCipherStreams {
    class  DesTransform : BlockTransforms.IBlockTransform{
        private DesCiphers.DesCipher cipher;

public DesTransform ( byte[]  key) 
				{
					cipher = new DesCiphers.DesCipher () ; 
                    cipher.SetKey (key) ; 
				}
public DesTransform ( byte[]  key,byte[]  iv) 
				{
					cipher = new DesCiphers.DesCipher () ; 
                    // The IV is given to the cipher before the key.
                    cipher.SetIV (iv) ; 
                    cipher.SetKey (key) ; 
				}
public void ProcessBlock ( byte[]  input,int  inputOffset,int  length,byte[] output,int  outputOffset) 
				{
                    cipher.ProcessBlock (input,inputOffset,length,output,outputOffset) ; 
				}
public  void ProcessFinalBlock ( byte[]  input,int  inputOffset,int  length,byte[] output,int  outputOffset) 
				{
					cipher.ProcessFinalBlock (input,inputOffset,length,output,outputOffset) ; 
				}
				
				public int BlockSize
				{
        // Fixed at 8 bytes, the DES block size, whatever key is used.
        get {return  8 ; }
				}
    }
}
