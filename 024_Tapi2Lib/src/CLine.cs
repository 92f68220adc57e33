using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;


namespace Tapi2Lib
{
    // TAPI Line Device Class
    public class CLine
    {
        // private fields
        private uint m_deviceID;                 // tapi dev class device id
        // margin for TAPI negotiated version (others depend on it)
        protected internal uint m_TapiNegotiatedVer;
        protected internal CTapi.lineextensionid m_LineExtensionID;
        
        protected internal bool m_IsCompatible;
        private CTapi m_CTapi=null;
        private string m_ProviderInfo;
        private string m_SwitchInfo;
        private uint m_PermanentLineID;
        private string m_LineName;
        private CTapi.StringFormat m_StringFormat;
        private CTapi.LineAddressMode m_AddressModes ;
        private uint m_NumAddresses ;
        private CTapi.LineBearerMode m_BearerModes;
        private uint m_MaxRate ;
        private CTapi.LineMediaMode m_MediaModes;
        private CTapi.LineToneMode m_GenerateToneModes;
        private uint m_GenerateToneMaxNumFreq;
        private CTapi.LineDigitMode m_GenerateDigitModes;
        private uint m_MonitorToneMaxNumFreq ;
        private uint m_MonitorToneMaxNumEntries;
        private CTapi.LineDigitMode m_MonitorDigitModes;
        private uint m_GatherDigitsMinTimeout;
        private uint m_GatherDigitsMaxTimeout;
        private uint m_MedCtlDigitMaxListSize;
        private uint m_MedCtlMediaMaxListSize;
        private uint m_MedCtlCallStateMaxListSize;
        private CTapi.LineDevCapFlags m_DevCapFlags;
        private uint m_MaxNumActiveCalls ;
        private CTapi.LineAnswerMode m_AnswerMode;
        private uint m_RingModes;
        private CTapi.LineDevState m_LineStates;
        private CTapi.LineFeature m_LineFeatures;
        private System.Guid m_PermanentLineGuid;
        private bool m_LineValid;
		protected internal uint m_ExtVersion;

        private IntPtr m_hLine;
        private CAddress [] m_CAddresses;

        // constructor of the class
        #region constructr
        public CLine( CTapi Tapi, uint deviceID )
        {
            m_deviceID = deviceID;
            m_CTapi = Tapi;
            m_hLine = IntPtr.Zero ;
			m_ExtVersion = 0; 
            m_LineValid = true;
        } 
        #endregion

        #region properties
		public IntPtr hTapi
		{
			get{ return m_CTapi.hTapi;}
		}
        public IntPtr hLine
        {
            get{ return m_hLine;}
        }
		public uint DeviceID
        {
            get { return m_deviceID;}
        }
		
		public uint TapiNegotiatedVer
		{
			get { return m_TapiNegotiatedVer;}
		}
		public CTapi.lineextensionid LineExtensionID   
		{
			get { return m_LineExtensionID;}
		}
		public uint ExtVersion
		{
			get { return m_ExtVersion;}
		}
		public bool     IsCompatible
		{
			get { return m_IsCompatible;}
		}
        public string   ProviderInfo
        {
            get { return m_ProviderInfo;}
        }
        public string   SwitchInfo
        {
            get { return m_SwitchInfo;}
        }
        public uint PermanentLineID
        {
            get { return m_PermanentLineID;}
        }
        public string LineName
        {
            get { return m_LineName;}
        }
        public CTapi.StringFormat StringFormat
        {
            get { return m_StringFormat;}
        }
        public CTapi.LineAddressMode AddressModes
        {
            get { return m_AddressModes;}
        }
        public uint NumAddresses
        {
            get { return m_NumAddresses;}
        }
        public CTapi.LineBearerMode BearerModes
        {
            get { return m_BearerModes;}
        }
        public uint MaxRate
        {
            get { return m_MaxRate;}
        }
        public CTapi.LineMediaMode  MediaModes
        {
            get { return m_MediaModes;}
        }
        public CTapi.LineToneMode GenerateToneModes
        {
            get { return m_GenerateToneModes;}
        }
        public uint GenerateToneMaxNumFreq
        {
            get { return m_GenerateToneMaxNumFreq;}
        }
        public CTapi.LineDigitMode GenerateDigitModes
        {
            get { return m_GenerateDigitModes;}
        }
        public uint MonitorToneMaxNumFreq
        {
            get { return m_MonitorToneMaxNumFreq;}
        }
        public uint MonitorToneMaxNumEntries
        {
            get { return m_MonitorToneMaxNumEntries;}
        }
        public CTapi.LineDigitMode MonitorDigitModes
        {
            get { return m_MonitorDigitModes;}
        }
        public uint GatherDigitsMinTimeout
        {
            get { return m_GatherDigitsMinTimeout;}
        }
        public uint GatherDigitsMaxTimeout
        {
            get { return m_GatherDigitsMaxTimeout;}
        }
        public uint MedCtlDigitMaxListSize
        {
            get { return m_MedCtlDigitMaxListSize;}
        }
        public uint MedCtlMediaMaxListSize
        {
            get { return m_MedCtlMediaMaxListSize;}
        }
        public uint MedCtlCallStateMaxListSize
        {
            get { return m_MedCtlCallStateMaxListSize;}
        }
        public CTapi.LineDevCapFlags DevCapFlags
        {
            get { return m_DevCapFlags;}
        }
        public uint MaxNumActiveCalls
        {
            get { return m_MaxNumActiveCalls;}
        }
        public CTapi.LineAnswerMode  AnswerMode
        {
            get { return m_AnswerMode;}
        }
        public uint RingModes
        {
            get { return m_RingModes;}
        }
        public CTapi.LineDevState LineStates
        {
            get { return m_LineStates;}
        }
        public CTapi.LineFeature LineFeatures
        {
            get { return m_LineFeatures;}
        }
        public System.Guid PermanentLineGuid
        {
            get { return m_PermanentLineGuid;}
        }
        public CAddress[ ] Addresses
        {
            get { return m_CAddresses;}
        }
        public bool LineValid
        {
            get {return m_LineValid;}
            set {m_LineValid = value;}
        }
        #endregion
        
         
        public override string ToString()
        {
            return LineName;
        }

        public CTapi.LineErrReturn GetDeviceCaps()
        {
			CTapi.linedevcaps devcaps			= new CTapi.linedevcaps ();
			
			int allocationSize		= 1;
            int fixedStructSize     = Marshal.SizeOf(devcaps);
			int resizedStructSize	= fixedStructSize;
			int scratch				= fixedStructSize;
            byte[] buffer			= null;

			devcaps.dwTotalSize		= (uint)resizedStructSize;

			//loop it until we get the structure content correct
			bool bchooseNext		= true;

			CTapi.LineErrReturn lerror = CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL ;
			
			while (bchooseNext)
			{
				// Get all available buffer memory
				if (resizedStructSize - scratch > 0)
				{
					allocationSize					= (resizedStructSize) - fixedStructSize + 1;
				}
				else
				{
					allocationSize					= 1;
				}
				
				//inform CAPI of the total memory buffer size
				devcaps.dwTotalSize					= (uint)(allocationSize + fixedStructSize - 1);

				//allocate the memory
				IntPtr lpDevcaps					= Marshal.AllocHGlobal(resizedStructSize);

				// Place structure into unmanaged memory
				Marshal.StructureToPtr(devcaps,lpDevcaps,true);

				// IF memory is TOO SMALL, scratch is updated with required memory,
				// if everything went out ok, scratch holds the total amount of memory used (set by this call) 
                lerror = CTapi.lineGetDevCaps(hTapi, DeviceID, TapiNegotiatedVer, 0, lpDevcaps);

				//read the memory into structure 
				Marshal.PtrToStructure(lpDevcaps,devcaps);
				
				//update scratchValue, available memory is in both cases  dwTotal size
				//needed memory is updated in all cases
				scratch								= (int)devcaps.dwTotalSize;
				resizedStructSize					= (int)devcaps.dwNeededSize ;
				
				//we are here either becouse managed structure was of the proper size, or 
				//the structure was TOO SMALL
				
				//test if structure was not too small and if we have enough memory
				if ((lerror != CTapi.LineErrReturn.LINEERR_OK || resizedStructSize <= scratch) &&
                    lerror != CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL)
					// no more structure size allocation - get out of the loop
				{
					bchooseNext						= false;
				}
				
			
				//if no memory error read return of the lineGetDevCaps into the managed buffer
				if (bchooseNext == false)
				{
                    buffer = new byte[scratch];
                    Marshal.Copy(lpDevcaps, buffer, 0, scratch);
				}

				//release the memory on the unmanaged sside
				Marshal.FreeHGlobal(lpDevcaps);  
   
			}
			
			//put the structure to the desired format by calling FillDevice function: check
			if (lerror == CTapi.LineErrReturn.LINEERR_OK)
			{
				if (FillDeviceCaps(devcaps,buffer) == false)
				{
					LineValid = false;
				}
			}
			
			
			return lerror;

        }
        public CTapi.LineErrReturn Configure(IntPtr owner)
        {
            return CTapi.lineConfigDialog(DeviceID,owner ,string.Empty);
        }
        public CTapi.LineErrReturn ConfigureLocation(IntPtr owner)
        {
            return CTapi.lineTranslateDialog (hTapi,DeviceID ,TapiNegotiatedVer,owner,string.Empty);
        }

        // fills the address array of the CLine class with CAddess objects
        public CTapi.LineErrReturn FillAddressCaps()
        {
            CTapi.LineErrReturn retVal = CTapi.LineErrReturn.LINEERR_OK;
            CAddress address;

            for(int c1 = 0 ; c1 < NumAddresses ; c1++ )
			{
				address =  new CAddress(this,(uint)c1,ExtVersion );
				retVal = address.GetAddrCaps();
				if (retVal == CTapi.LineErrReturn.LINEERR_OK)
					address.AddressValid =true;
				else
					address.AddressValid =false;
				m_CAddresses[c1] =address;
			}

            return retVal;
        }
        
        public string GetLineInfoString()
        {
            // line info shown in the dialog box:
            // line name
            // provider info
            // switch info
            // address modes
            // bearer modes
            // media modes
            // is voice line
            // Number of Addresses 
            // extensions supported
			System.Text.StringBuilder strBuilder = new System.Text.StringBuilder(600);
			strBuilder.Append("Device ID: " + DeviceID + System.Environment.NewLine );
			
            strBuilder.Append("Line Name: " + LineName + System.Environment.NewLine );
			strBuilder.Append("Provider Info: " + ProviderInfo + System.Environment.NewLine);
			strBuilder.Append("Switch Info: " + SwitchInfo + System.Environment.NewLine);
            strBuilder.Append("Address Modes: " + AddressModes.ToString() + System.Environment.NewLine);
			strBuilder.Append("Bearer Modes: " + BearerModes.ToString() + System.Environment.NewLine);
			strBuilder.Append("Media Modes: " + MediaModes.ToString() + System.Environment.NewLine);
			strBuilder.Append("Is Voice Line: " + this.IsVoiceLine().ToString() + System.Environment.NewLine);
			strBuilder.Append("Number of Addresses: " + this.NumAddresses.ToString() + System.Environment.NewLine);
			strBuilder.Append("Line Features: " + LineFeatures.ToString() + System.Environment.NewLine);
			strBuilder.Append("Extension Version: " + ExtVersion.ToString("X") + System.Environment.NewLine);
			return strBuilder.ToString();
        }
        
        public bool IsVoiceLine()
        {
            if( ((BearerModes & CTapi.LineBearerMode.LINEBEARERMODE_VOICE) != 0 ) &&
                ((MediaModes & CTapi.LineMediaMode.LINEMEDIAMODE_INTERACTIVEVOICE) !=0) &&
                ((LineFeatures & CTapi.LineFeature.LINEFEATURE_MAKECALL) != 0) )  return true ;
            else return false;
        }

        public CTapi.LineErrReturn LineClose()
        {
            if (m_hLine != IntPtr.Zero)
                return CTapi.lineClose(m_hLine);
            else
                return CTapi.LineErrReturn.LINEERR_OK;
        }


		public CTapi.LineErrReturn LineOpen(uint deviceID, CTapi.LineCallPrivilege priv)
		{
            CTapi.linecallparams callparams = new CTapi.linecallparams();
            
			if(priv == CTapi.LineCallPrivilege.LINECALLPRIVILEGE_NONE)
				return CTapi.LineErrReturn.LINEERR_INVALCALLPRIVILEGE;

			// check for compatibility
			if (IsCompatible == false)
				return CTapi.LineErrReturn.LINEERR_INCOMPATIBLEAPIVERSION;

			return CTapi.lineOpen(hTapi,deviceID,out m_hLine,TapiNegotiatedVer,m_ExtVersion,m_CTapi.CallBack,priv,m_MediaModes,callparams);
		}
        #region private member functions

        /// <summary>
        /// attempt to populate the member fields of CLine object from the information
        /// contained in linedevcaps structure and TAPI enumerations
        /// </summary>
        /// <param name="devcaps">the initialized structure with data returned by lineGetDevCaps API call</param>
        /// <param name="buffer"> byte array with info</param>
        /// <returns></returns>
		private bool FillDeviceCaps(CTapi.linedevcaps devcaps, byte [] buffer)
		{

			try
			{	//parse header stuff to the CLine

				//checkup on first: string decoder, switch on dwStrin format member of devcaps structure
				//to obtain it's value
				Decoder dc											= null;
				m_StringFormat										= (CTapi.StringFormat)devcaps.dwStringFormat;
				dc													= CTapi.GetDecoder(m_StringFormat);
			
				//make the job through utility class: string from byte array
                //see CApiUtils.cs module
                m_ProviderInfo = CAPIUtils.StringFromByteArray(buffer, (int)devcaps.dwProviderInfoOffset,(int)devcaps.dwProviderInfoSize, dc);
                m_SwitchInfo = CAPIUtils.StringFromByteArray(buffer, (int)devcaps.dwSwitchInfoOffset,(int)devcaps.dwSwitchInfoSize, dc);
                m_PermanentLineID = devcaps.dwPermanentLineID;
                m_LineName = CAPIUtils.StringFromByteArray(buffer, (int)devcaps.dwLineNameOffset,(int)devcaps.dwLineNameSize, dc);
			

				//the flag members of the structure are mapped on the TAPI enumerations through casts
                   
					m_AddressModes											= (CTapi.LineAddressMode)devcaps.dwAddressModes;
					m_NumAddresses											= devcaps.dwNumAddresses;
					m_CAddresses											= new CAddress[m_NumAddresses];
					m_BearerModes											= ( CTapi.LineBearerMode)devcaps.dwBearerModes;
					m_MaxRate												= devcaps.dwMaxRate;
					m_MediaModes											= ( CTapi.LineMediaMode)devcaps.dwMediaModes ; 
					m_LineFeatures										= (CTapi.LineFeature)devcaps.dwLineFeatures;
				
				
			}
			catch(Exception e)
			{
				MessageBox.Show(e.Message);
				return false;
			}

			return true;
		}
		
      
        #endregion
    }
}
