using System;
using System.Runtime.InteropServices;
using System.Text;


namespace Tapi2Lib
{
    public class CLocations
	{
		private CTapi                                        tapi ;
        private LocationCollection                    locations;
        private CallingCardCollection               callingCards;
        private int currentLocation;
        private int currentPreferredCardID;

        public int CurrentLocation
        {
            get{return currentLocation ;}
        }
       
        public int CurrentPreferredCardID
        {
            get { return currentPreferredCardID ;}
        }
        public LocationCollection LocationList
        {
            get{return locations;}
                            
        }
   
       [StructLayout(LayoutKind.Sequential)]
        internal class HelperStruct
        {
            //TOTAL SIZE
            //SIZE NEEDED
            //SIZE USED
            internal uint TotalSize;
            internal uint NeededSize;
            internal uint UsedSize;
	
            // STUFF FOR LOCATIONS
            internal uint NumLocations;
            internal uint LocationListSize        ;
            internal uint LocationListOffset      ;
            internal uint CurrentLocationID       ;

            // STUFF FOR CARDS
            internal uint NumCards               ;
            internal uint CardListSize           ;
            internal uint CardListOffset         ;
            internal uint CurrentPreferredCardID ;
        }

        [StructLayout(LayoutKind.Sequential)]
        internal class LineLocationEntry
        {
 
            internal int PermanentLocationID         ;
            internal int LocationNameSize            ;
            internal int LocationNameOffset          ; 
            internal int CountryCode                 ;
            internal int CityCodeSize                ;
            internal int CityCodeOffset              ;
            internal int PreferredCardID             ;
            internal int LocalAccessCodeSize         ;
            internal int LocalAccessCodeOffset       ;
            internal int LongDistanceAccessCodeSize  ;
            internal int LongDistanceAccessCodeOffset;
            internal int TollPrefixListSize          ;
            internal int TollPrefixListOffset        ;
            internal int CountryID                   ;
            internal int Options                     ;
            internal int CancelCallWaitingSize       ;
            internal int CancelCallWaitingOffset     ;


        }

        [StructLayout(LayoutKind.Sequential)]
        internal class LineCardEntry
        {
            internal int             PermanentCardID;
            internal int             CardNameSize;
            internal int             CardNameOffset;
            internal int             CardNumberDigits;
            internal int             SameAreaRuleSize;
            internal int             SameAreaRuleOffset;
            internal int            LongDistanceRuleSize;
            internal int             LongDistanceRuleOffset;
            internal int             InternationalRuleSize;
            internal int             InternationalRuleOffset;
            internal int            Options;
        }


 
         [DllImport("Tapi32.dll", EntryPoint="lineGetTranslateCapsW", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern CTapi.LineErrReturn lineGetTranslateCaps(IntPtr hLineApp, uint dwAPIVersion, IntPtr lpTranslateCaps);
        
        public CLocations(CTapi tapi)
        {
          
            locations = new LocationCollection ();
            callingCards = new CallingCardCollection();
            this.tapi = tapi;
            GetData();
        }
        public CTapi.LineErrReturn GetData()
        {

            CTapi.LineErrReturn retVal = CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL;

            HelperStruct                    ms = new HelperStruct();
            int                               allocationSize = 1;
            byte[]                          buffer = null;
            int                fixedStructSize = Marshal.SizeOf(ms);
  
            int resizedStructSize = fixedStructSize;
            
			int                             scratch = fixedStructSize ;
            ms.TotalSize = (uint)resizedStructSize;

            bool bSelectNext = true;
            while(bSelectNext)
            {
                // All remaining memory in the buffer
                if (resizedStructSize - scratch > 0)
				{
					allocationSize = (resizedStructSize) - fixedStructSize + 1;
				}
				else
				{
					allocationSize = 1;
				}
				
				// Inform CAPI of the total buffer size
				ms.TotalSize = (uint)(allocationSize + fixedStructSize - 1);

				//allocate enough memory in unmanaged address space
				IntPtr lpMainStructure = Marshal.AllocHGlobal(resizedStructSize);

				// do this for dwTotalSize to be meaningfull 
				Marshal.StructureToPtr(ms, lpMainStructure, true);


				retVal = lineGetTranslateCaps(tapi.hTapi, 0x00030002, lpMainStructure);

				// read the unmanaged memory address lpMainStructure
				Marshal.PtrToStructure(lpMainStructure,ms);

                //check if structSize assignments would be made in the loop and used
				scratch	= (int)ms.TotalSize;
				resizedStructSize = (int)ms.NeededSize; 
                
                //check to see if the loop should continue
                // all is well, get out and process the buffer
                if ((retVal != CTapi.LineErrReturn.LINEERR_OK || resizedStructSize <= scratch) && 
                      retVal != CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL)
                    bSelectNext = false;

                // get the buffer out in the managed memory
                if (bSelectNext == false)
                {
                    buffer = new byte[scratch];
                    Marshal.Copy(lpMainStructure, buffer, 0, scratch);
                }
                
                // free unmanaged memory
                Marshal.FreeHGlobal(lpMainStructure);

            } // while(bSelectNext)
            
            
            // if we have some locations, create the array and fill it ...
            if ((int)ms.NumLocations > 0)
            {
                locations = new LocationCollection((int)ms.NumLocations);
                PopulateLocations(buffer, ms , (int)ms.NumLocations);
            }
            currentLocation = (int)ms.CurrentLocationID;
            
            // if we have some cards, create the array and fill it ...
            if ((int)ms.NumCards > 0)
            {
                callingCards =new CallingCardCollection((int)ms.NumCards);
                PopulateCallingCards(buffer, ms , (int)ms.NumCards);
            }
            currentPreferredCardID = (int)ms.CurrentPreferredCardID;

            
            return retVal;
        }

        private void PopulateLocations(byte[] arr, HelperStruct hStruct, int numberLocations)
        {
            LineLocationEntry       locationentry;
			int currOffset = (int)hStruct.LocationListOffset; 
		    Location loc;
			Decoder dc;
			dc=(new UnicodeEncoding()).GetDecoder();
			for(int c1 = 0; c1 < numberLocations ; c1++ )
			{
				locationentry							= new LineLocationEntry();
				locationentry.PermanentLocationID					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocationNameSize						= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocationNameOffset						= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CountryCode								= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CityCodeSize							= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CityCodeOffset							= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.PreferredCardID						= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocalAccessCodeSize					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocalAccessCodeOffset					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4;
				locationentry.LongDistanceAccessCodeSize				= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4;
				locationentry.LongDistanceAccessCodeOffset			= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4;
				locationentry.TollPrefixListSize						= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.TollPrefixListOffset					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CountryID								= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.Options									= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CancelCallWaitingSize					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CancelCallWaitingOffset					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
			
				loc														= new Location();
		
				// using TAPI managed struct stuff to fill in the managed struct 
				loc.permanentID							= locationentry.PermanentLocationID;

				
				//populate a string with source byte array and dest byte array offset
				// the same goes for the rest of string fields

				loc.name									=CAPIUtils.StringFromByteArray(arr,locationentry.LocationNameOffset, 
                    locationentry.LocationNameSize,dc);

				loc.countryCode									= locationentry.CountryCode;

				loc.cityCode								=CAPIUtils.StringFromByteArray(arr,locationentry.CityCodeOffset, 
                    locationentry.CityCodeSize,dc);

				loc.preferredCardID									= locationentry.PreferredCardID;

				loc.localAccessCode								=CAPIUtils.StringFromByteArray(arr,locationentry.LocalAccessCodeOffset, 
                    locationentry.LocalAccessCodeSize,dc);
				
				loc.longDistanceAccessCode								=CAPIUtils.StringFromByteArray(arr,locationentry.LongDistanceAccessCodeOffset, 
                    locationentry.LongDistanceAccessCodeSize,dc);
				
				loc.tollPrefixList								=CAPIUtils.StringFromByteArray(arr,locationentry.TollPrefixListOffset, 
                    locationentry.TollPrefixListSize,dc);

				loc.countryID									= locationentry.CountryID;
				loc.options									= locationentry.Options;

				loc.cancelCallWaiting								=CAPIUtils.StringFromByteArray(arr,locationentry.CancelCallWaitingOffset, 
                    locationentry.CancelCallWaitingSize,dc);
			
				locations.Add(loc);
			}
                                              
        }

        private void PopulateCallingCards(byte[] arr, HelperStruct hStruct, int numberCallingCards)
        {
            LineCardEntry           cardentry;
		    CallingCard car;
			Decoder dc;
            int currOffset = (int)hStruct.CardListOffset; 
			dc=(new UnicodeEncoding()).GetDecoder();

			for(int c1 = 0 ; c1 < numberCallingCards ; c1++ )
			{
				cardentry							= new LineCardEntry();
				cardentry.PermanentCardID					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.CardNameSize							= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.CardNameOffset						= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.CardNumberDigits								= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.SameAreaRuleSize							= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.SameAreaRuleOffset							= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.LongDistanceRuleSize								= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.LongDistanceRuleOffset							= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.InternationalRuleSize					= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.InternationalRuleOffset				= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.Options								= (int)System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				
				car											= new CallingCard();
		
				car.permanentCardID							= cardentry.PermanentCardID;
				car.name									= CAPIUtils.StringFromByteArray(arr,cardentry.CardNameOffset, 
                    cardentry.CardNameSize,dc);
				car.numberDigits								= cardentry.CardNumberDigits;
				car.sameAreaDialingRule								=CAPIUtils.StringFromByteArray(arr,cardentry.SameAreaRuleOffset, 
                    cardentry.SameAreaRuleSize,dc);
				
				car.longDistanceDialingRule								=CAPIUtils.StringFromByteArray(arr,cardentry.LongDistanceRuleOffset, 
                    cardentry.LongDistanceRuleSize,dc);
				
				car.internationalDialingRule								=CAPIUtils.StringFromByteArray(arr,cardentry.InternationalRuleOffset, 
                    cardentry.InternationalRuleSize,dc);
				

				// DWORD Conversion .... 
				car.options									= (CTapi.LineCardOption)(uint)cardentry.Options;
			
				callingCards.Add(car);
			}


  
        }

    }
}
