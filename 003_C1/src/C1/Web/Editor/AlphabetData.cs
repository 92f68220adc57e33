/*
 * Supplies two fixed character sets as strings: the 26 lowercase ASCII letters, and a separate
 * string of extra characters.
 */
namespace C1.Web.Editor
{
   internal class AlphabetData
   {
       internal AlphabetData()
       {
       }

       internal static string GetLowerCaseLetters(){
           return "abcdefghijklmnopqrstuvwxyz";
       }

	   internal static string GetExtendedLetters()
	   {
		   return "'åàáâäçèéêëíîïñóôöõùúûüœæлидерыкпфгаютвянйзоьсм";
	   }	
   }
}
