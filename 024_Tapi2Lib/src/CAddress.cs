using System;
using System.Runtime.InteropServices;
using System.Text;

// CAddress is the intermediate class that represents address devices.   
namespace Tapi2Lib
{
    public class CAddress
    {
        private CLine m_AddressLine;
        private uint m_AddressID;
        private uint m_dwExtVersion;
        private string m_AddressName;
        private CTapi.LineAddressCapFlags m_Flags;
        private uint m_NumRingsNoAnswer;
        private CTapi.LineAddressSharing m_LinePossible;
        private CTapi.LineAddressSharing m_PhonePossible;
        private bool m_AddressValid;

        // constructor for this class
        #region constructor
        //CAddress is therefore directly created from CLine class because it represents address devices
		public CAddress(CLine AddressLine, uint addressID, uint dwExtVersion)
		{
   
			m_AddressLine = AddressLine;
			m_AddressID = addressID;
			m_dwExtVersion = dwExtVersion;
		}
         #endregion


        //member functions of this class
        #region member functions

        /// <summary>
        /// This function is part of the chain of function calls made at startup
        /// to populate the Addresses(array of CAddress objects) of CLine object
        /// </summary>
		
		internal CTapi.LineErrReturn GetAddrCaps()
		{          
     
			CTapi.LineErrReturn lResult;
            int                 allocationSize       = 1;
            byte []             buffer               = null;
			uint dwExtVersion = m_dwExtVersion;
            CTapi.lineaddresscaps addresscaps= new CTapi.lineaddresscaps();

            // structure already init at declaration
			// set buffer's member dwTotalSize to the size of the structure
			int fixedStructSize                     = Marshal.SizeOf(addresscaps);

			// set the size of the buffer to be allocated to dwTotalSize member
			int resizedStructSize					= fixedStructSize;

            //populate the dwTotalSize and dwNeededSize members 
			int scratch								= fixedStructSize ;
			addresscaps.dwTotalSize					= (uint)resizedStructSize;

			// start the loop until the buffer is big enough
			bool  bSelectNext = true;
			do
			{
                // All remaining memory in the buffer
                if (resizedStructSize - scratch > 0)
                    allocationSize = (resizedStructSize) - fixedStructSize + 1;
                else
                    allocationSize = 1;

                // Inform CAPI of the total buffer size
                addresscaps.dwTotalSize = (uint)(allocationSize + fixedStructSize - 1);

				//allocate enough memory in unmanaged address space
			    IntPtr lpAddressCaps = Marshal.AllocHGlobal(resizedStructSize);

				// do this for dwTotalSize to be meaningfull 
				Marshal.StructureToPtr(addresscaps, lpAddressCaps, true);

				lResult										= CTapi.lineGetAddressCaps(m_AddressLine.hTapi,m_AddressLine.DeviceID,
                                                                m_AddressID,m_AddressLine.TapiNegotiatedVer,dwExtVersion,lpAddressCaps);

				// read the unmanaged memory address lpAddressCaps
				Marshal.PtrToStructure(lpAddressCaps,addresscaps);

				//check if structSize assignments would be made in the loop and used
				scratch										= (int)addresscaps.dwTotalSize;
				resizedStructSize							= (int)addresscaps.dwNeededSize;

				//assign value to the bSelect
				// no memory issues - quit !!
				if (lResult != CTapi.LineErrReturn.LINEERR_OK || 
					(resizedStructSize <= scratch  && lResult != CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL))
				{
					bSelectNext								= false;
				}
				// once the loop is done, copy the structure with its variable part
				if(!bSelectNext)
				{ //get the buffer out in the managed memory
					buffer									= new byte[scratch];

					//this is the correct way of obtaining variable size buffer with marshalled info
					Marshal.Copy(lpAddressCaps,buffer,0,scratch);
				}
				
				// Free the memory allocated
				Marshal.FreeHGlobal(lpAddressCaps);
			} while(bSelectNext);

            // we have the address capabilities ... read info off the buffer 
			if (lResult == CTapi.LineErrReturn.LINEERR_OK)
				if(buffer != null ) FillAddressCaps(addresscaps,buffer);
            
            // have any errors, the address is not valid
            if (lResult != CTapi.LineErrReturn.LINEERR_OK)
                AddressValid = false;

            return lResult;
		}





  

        /// <summary>
        /// populate the member of CAddress object with info from the
        /// buffer and addresscaps structure
        /// </summary>
        /// <param name="addresscaps"></param>
        /// <param name="buffer"></param>
        /// <returns></returns>
        private bool FillAddressCaps (CTapi.lineaddresscaps addresscaps,byte[] buffer)
        {       
            try
            {   //info is encoded based on the StringFormat in CLine
                Decoder dc=null;
                dc=CTapi.GetDecoder(m_AddressLine.StringFormat);
                // page 49 TAPI 2.1 Reference
                m_AddressName=CAPIUtils.StringFromByteArray(buffer, (int)addresscaps.dwAddressOffset,(int)addresscaps.dwAddressSize, dc);
                m_Flags=(CTapi.LineAddressCapFlags) addresscaps.dwAddrCapFlags;
                m_NumRingsNoAnswer = addresscaps.dwNumRingsNoAnswer;
                m_LinePossible = (CTapi.LineAddressSharing) addresscaps.dwLinePossible;
                m_PhonePossible = (CTapi.LineAddressSharing) addresscaps.dwPhonePossible;

            }
            catch(Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.Message);
                return false;
            }
            return true;
        }

       
        #endregion


        //properties
        #region properties
        /// <summary>
        /// dword value with bit defined of TAPI
        /// </summary>
		public CTapi.LineAddressCapFlags Flags 
		{
			get {return m_Flags;} 
		}
        /// <summary>
        /// Name of the address assigned by service provider (used for prompt in the address selector)
        /// </summary>
		public string AddressName
		{
			get {return m_AddressName;}	
		}
        /// <summary>
        /// max number of ring expected until the next address is offered
        /// </summary>
		public uint NumRingsNoAnswer
		{
			get {return m_NumRingsNoAnswer;}	
		}
        /// <summary>
        /// dword mask value with bit defined by Tapi enumerations (LINEADDR...)
        /// </summary>
		public CTapi.LineAddressSharing LinePossible
		{
			get {return m_LinePossible ;}	
		}
        /// <summary>
        /// dword masking value with bit define by LINEADDR... constants
        /// </summary>
		public CTapi.LineAddressSharing PhonePossible
		{
			get {return m_PhonePossible ;}	
		}
        /// <summary>
        /// /indicate if the address is usefull for making calls
        /// </summary>
		public bool AddressValid
		{
			get{ return m_AddressValid;}
			set{m_AddressValid=value;}
		}

		#endregion
	}
}
