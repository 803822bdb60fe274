namespace BlockCipherStreams {
    class  DesTransform : aTVJTwuWZUNDn6U0Tqq.R1yZCCuicIGVtlonelV{
        private qe4KPA7Va2Tv18CmrMw.DesCipher cipher;

public DesTransform ( byte[]  key) 
				{
					cipher = new qe4KPA7Va2Tv18CmrMw.DesCipher () ; 
                    cipher.U6MOAaaKsv (key) ; 
				}
public DesTransform ( byte[]  key,byte[]  iv) 
				{
					cipher = new qe4KPA7Va2Tv18CmrMw.DesCipher () ; 
                    cipher.a4yOnXljPT (iv) ; 
                    cipher.U6MOAaaKsv (key) ; 
				}
public void ProcessBlock ( byte[]  input,int  inputOffset,int  length,byte[] output,int  outputOffset) 
				{
                    cipher.Q2GOhDgmXt (input,inputOffset,length,output,outputOffset) ; 
				}
public  void ProcessFinalBlock ( byte[]  input,int  inputOffset,int  length,byte[] output,int  outputOffset) 
				{
					cipher.BxyOSjG37q (input,inputOffset,length,output,outputOffset) ; 
				}
				
				public int BlockSize
				{
        get {return  8 ; }
				}
    }
}
