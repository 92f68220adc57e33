/*
 * Reads the telephony location and calling-card lists through lineGetTranslateCapsW and turns them
 * into Location and CallingCard objects. The constructor creates empty collections and then calls
 * GetData. GetData keeps enlarging an unmanaged buffer until the call reports that the whole
 * variable-length result fits, copies that result into a managed byte array, and passes the array
 * to PopulateLocations and PopulateCallingCards. Those two walk fixed-size entry records at the
 * list offsets and decode each referenced string from the same array, so every offset is counted
 * from the buffer's first byte.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;


namespace Tapi2Lib
{
    public class CLocations
	{
		/// <summary>
		/// Supplies the application handle (hTapi) that GetData passes to lineGetTranslateCaps.
		/// </summary>
		private CTapi                                        tapi ;
        /// <summary>
        /// Starts empty in the constructor and is replaced by GetData only when the call reports at
        /// least one location, so a later refresh that reports zero locations leaves the earlier
        /// entries in place.
        /// </summary>
        private LocationCollection                    locations;
        private CallingCardCollection               callingCards;
        /// <summary>
        /// Copied from CurrentLocationID on every GetData run, including runs that report no
        /// locations.
        /// </summary>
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
   
       /// <summary>
       /// Fixed header that is marshalled into the start of the unmanaged buffer. Its field order
       /// must match the native layout because StructureToPtr and PtrToStructure copy it field by
       /// field. With eleven uint fields it is 44 bytes, which is the first buffer size GetData
       /// tries.
       /// </summary>
       [StructLayout(LayoutKind.Sequential)]
        internal class LineTranslateCaps
        {
            //TOTAL SIZE
            //SIZE NEEDED
            //SIZE USED
            internal uint TotalSize;
            /// <summary>
            /// Set by the call to the byte count the full result needs; GetData compares it with
            /// TotalSize to decide whether another pass with a bigger buffer is required.
            /// </summary>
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

        /// <summary>
        /// Holds one location record as PopulateLocations reads it. It is never marshalled, but its
        /// field order mirrors the 17 four-byte values read in sequence, so each record takes 68
        /// bytes. Every Size/Offset pair names a string stored elsewhere in the same buffer.
        /// </summary>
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

        /// <summary>
        /// Holds one calling-card record in the same way: 11 four-byte values, so 44 bytes per
        /// entry, read in this order by PopulateCallingCards.
        /// </summary>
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


 
         /// <summary>
         /// Binds the wide-character export, which matches the UnicodeEncoding decoders used to
         /// read the returned strings.
         /// </summary>
         [DllImport("Tapi32.dll", EntryPoint="lineGetTranslateCapsW", CharSet=CharSet.Auto, SetLastError=true)]
        private static extern CTapi.LineErrReturn lineGetTranslateCaps(IntPtr hLineApp, uint dwAPIVersion, IntPtr lpTranslateCaps);
        
        /// <summary>
        /// GetData runs before the constructor returns, and its result code is discarded here. The
        /// empty collections created first keep LocationList non-null if the call returns nothing.
        /// </summary>
        public CLocations(CTapi tapi)
        {
          
            locations = new LocationCollection ();
            callingCards = new CallingCardCollection();
            this.tapi = tapi;
            GetData();
        }
        /// <summary>
        /// Fills the collections and the current IDs, and returns the last result of
        /// lineGetTranslateCaps. The loop exits when the call fails with anything other than
        /// LINEERR_STRUCTURETOOSMALL, or when it succeeds with NeededSize no larger than TotalSize.
        /// On that final pass the first TotalSize bytes are copied out before the unmanaged block
        /// is freed.
        /// </summary>
        public CTapi.LineErrReturn GetData()
        {

            CTapi.LineErrReturn retVal = CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL;

            LineTranslateCaps                    translateCaps = new LineTranslateCaps();
            int                               allocationSize = 1;
            byte[]                          buffer = null;
            int                fixedStructSize = Marshal.SizeOf(translateCaps);
  
            // resizedStructSize is the byte count allocated on each pass and, after the call, the
            // NeededSize it reported. scratch holds the last TotalSize, so the first pass, with
            // both at 44, allocates only the fixed header.
            int resizedStructSize = fixedStructSize;
            
			int                             scratch = fixedStructSize ;
            translateCaps.TotalSize = (uint)resizedStructSize;

            bool bSelectNext = true;
            while(bSelectNext)
            {
                // All remaining memory in the buffer
                if (resizedStructSize - scratch > 0)
				{
					// Worked example: if the first pass reports NeededSize 300 against TotalSize
					// 44, allocationSize becomes 300 - 44 + 1 = 257. TotalSize below then becomes
					// 257 + 44 - 1 = 300, equal to the 300 bytes allocated.
					allocationSize = (resizedStructSize) - fixedStructSize + 1;
				}
				else
				{
					// When no growth is pending, an allocationSize of 1 makes TotalSize equal to
					// the fixed header size.
					allocationSize = 1;
				}
				
				// Inform CAPI of the total buffer size
				translateCaps.TotalSize = (uint)(allocationSize + fixedStructSize - 1);

				//allocate enough memory in unmanaged address space
				IntPtr lpMainStructure = Marshal.AllocHGlobal(resizedStructSize);

				// do this for dwTotalSize to be meaningfull 
				Marshal.StructureToPtr(translateCaps, lpMainStructure, true);


				// The fixed value 0x00030002 is passed as dwAPIVersion on every pass.
				retVal = lineGetTranslateCaps(tapi.hTapi, 0x00030002, lpMainStructure);

				// read the unmanaged memory address lpMainStructure
				Marshal.PtrToStructure(lpMainStructure,translateCaps);

                //check if structSize assignments would be made in the loop and used
				scratch	= (int)translateCaps.TotalSize;
				resizedStructSize = (int)translateCaps.NeededSize; 
                
                //check to see if the loop should continue
                // all is well, get out and process the buffer
                if ((retVal != CTapi.LineErrReturn.LINEERR_OK || resizedStructSize <= scratch) && 
                      retVal != CTapi.LineErrReturn.LINEERR_STRUCTURETOOSMALL)
                    bSelectNext = false;

                // get the buffer out in the managed memory
                if (bSelectNext == false)
                {
                    // Only scratch (TotalSize) bytes are copied; on a successful final pass these
                    // cover the header plus all list entries and the strings their offsets point
                    // into.
                    buffer = new byte[scratch];
                    Marshal.Copy(lpMainStructure, buffer, 0, scratch);
                }
                
                // free unmanaged memory
                Marshal.FreeHGlobal(lpMainStructure);

            } // while(bSelectNext)
            
            
            // if we have some locations, create the array and fill it ...
            if ((int)translateCaps.NumLocations > 0)
            {
                // Replacing the collection rather than adding to it keeps entries from an earlier
                // GetData run from being duplicated; the count only sets the initial capacity.
                locations = new LocationCollection((int)translateCaps.NumLocations);
                PopulateLocations(buffer, translateCaps , (int)translateCaps.NumLocations);
            }
            currentLocation = (int)translateCaps.CurrentLocationID;
            
            // if we have some cards, create the array and fill it ...
            if ((int)translateCaps.NumCards > 0)
            {
                callingCards =new CallingCardCollection((int)translateCaps.NumCards);
                PopulateCallingCards(buffer, translateCaps , (int)translateCaps.NumCards);
            }
            currentPreferredCardID = (int)translateCaps.CurrentPreferredCardID;

            
            // The constructor ignores this value; other callers get LINEERR_OK only when the final
            // pass succeeded.
            return retVal;
        }

        /// <summary>
        /// Walks numberLocations consecutive 68-byte records starting at LocationListOffset, moving
        /// currOffset on by 4 after each ToInt32 read, so the read order must stay in step with
        /// LineLocationEntry. Example: with LocationListOffset 44, the second record starts at 112
        /// and the third at 180.
        /// </summary>
        private void PopulateLocations(byte[] arr, LineTranslateCaps translateCaps, int numberLocations)
        {
            LineLocationEntry       locationentry;
			int currOffset = (int)translateCaps.LocationListOffset; 
		    Location loc;
			Decoder dc;
			// Strings are decoded as UTF-16, and this one Decoder instance is reused for every
			// string field of every entry.
			dc=(new UnicodeEncoding()).GetDecoder();
			for(int c1 = 0; c1 < numberLocations ; c1++ )
			{
				locationentry							= new LineLocationEntry();
				// BitConverter reads in the machine's byte order, the same order in which the
				// native call in this process wrote the buffer.
				locationentry.PermanentLocationID					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocationNameSize						= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocationNameOffset						= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CountryCode								= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CityCodeSize							= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CityCodeOffset							= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.PreferredCardID						= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocalAccessCodeSize					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.LocalAccessCodeOffset					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4;
				locationentry.LongDistanceAccessCodeSize				= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4;
				locationentry.LongDistanceAccessCodeOffset			= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4;
				locationentry.TollPrefixListSize						= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.TollPrefixListOffset					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CountryID								= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.Options									= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CancelCallWaitingSize					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				locationentry.CancelCallWaitingOffset					= System.BitConverter.ToInt32(arr,currOffset);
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
			
				// Entries are appended in buffer order, so LocationList enumerates them in the
				// order the call returned them.
				locations.Add(loc);
			}
                                              
        }

        /// <summary>
        /// Walks numberCallingCards 44-byte records from CardListOffset in the same way; for
        /// example, with CardListOffset 500 the second card starts at 544.
        /// </summary>
        private void PopulateCallingCards(byte[] arr, LineTranslateCaps translateCaps, int numberCallingCards)
        {
            LineCardEntry           cardentry;
		    CallingCard card;
			Decoder dc;
            int currOffset = (int)translateCaps.CardListOffset; 
			// Card strings use the same UTF-16 decoding as location strings.
			dc=(new UnicodeEncoding()).GetDecoder();

			for(int c1 = 0 ; c1 < numberCallingCards ; c1++ )
			{
				cardentry							= new LineCardEntry();
				cardentry.PermanentCardID					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.CardNameSize							= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.CardNameOffset						= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.CardNumberDigits								= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.SameAreaRuleSize							= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.SameAreaRuleOffset							= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.LongDistanceRuleSize								= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.LongDistanceRuleOffset							= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.InternationalRuleSize					= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.InternationalRuleOffset				= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				cardentry.Options								= System.BitConverter.ToInt32(arr,currOffset);
				currOffset												+=4 ;
				
				card											= new CallingCard();
		
				card.permanentCardID							= cardentry.PermanentCardID;
				card.name									= CAPIUtils.StringFromByteArray(arr,cardentry.CardNameOffset, 
                    cardentry.CardNameSize,dc);
				card.numberDigits								= cardentry.CardNumberDigits;
				card.sameAreaDialingRule								=CAPIUtils.StringFromByteArray(arr,cardentry.SameAreaRuleOffset, 
                    cardentry.SameAreaRuleSize,dc);
				
				card.longDistanceDialingRule								=CAPIUtils.StringFromByteArray(arr,cardentry.LongDistanceRuleOffset, 
                    cardentry.LongDistanceRuleSize,dc);
				
				card.internationalDialingRule								=CAPIUtils.StringFromByteArray(arr,cardentry.InternationalRuleOffset, 
                    cardentry.InternationalRuleSize,dc);
				

				// DWORD Conversion .... 
				card.options									= (CTapi.LineCardOption)(uint)cardentry.Options;
			
				callingCards.Add(card);
			}


  
        }

    }
}
