/*
 * Builds a license number in the form of one letter followed by four three-digit groups from a
 * person's names and birth date, and checks an entered number against it. GetDriversLicense cleans
 * the names and then assembles the parts. EncodeLastName turns the last name into a letter and
 * three digits with the help of RemoveRepeatingChars. FindBestNamePrefix and EncodeMidName look up
 * the first and middle names in prefix tables, and EncodeDOB looks up the month and day.
 * IsValidDriversLicense rebuilds the number from the current properties and compares it with the
 * entered one. The constructor fills three lookup lists that are only read afterwards, and the
 * field m_sSearchValue carries the search text into the List.Find and FindAll predicates, so it
 * must be set right before each search.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using PlusCommon;

namespace MELTEVIK {    
    /// <summary>
    /// based on Michigan DL algorithm
    /// reference: drivers license verification procedure manual
    /// http://www.michigan.gov/documents/sos/Drivers_License_Manual_part2_317036_7.pdf
    /// </summary>
    public class cMDDriversLicense {
        #region constructor
        /// <summary>
        /// Each instance builds its own copies of the three lookup tables: 973 first-name rows, 26
        /// single-letter rows and 366 date rows. Creating one instance per check repeats that work
        /// each time. No shown method adds to or removes from the lists after construction, so one
        /// instance can be reused for many people, one call at a time.
        /// </summary>
        public cMDDriversLicense() {            
            // The names start as empty strings rather than null. GetDriversLicense therefore
            // returns an empty string until FirstName and LastName have both been set, and are
            // still non-empty after cleaning.
            FirstName = string.Empty;
            MidName = string.Empty;
            LastName = string.Empty;            

            // Starting this field from an empty string rather than null means FindPrefixCode can
            // call ToLower on it without failing, even before any search has stored a value.
            m_sSearchValue = string.Empty;

            // The three setup calls do not depend on each other or on the name properties, so
            // their order does not matter. All three finish here, before any public method can
            // run.
            SetupFirstNameCode();
            SetupMidNameCode();
            SetupDOBMonthCode();
        }


        #endregion

        #region properties                  
        /// <summary>
        /// Set by the caller, and overwritten with its cleaned form whenever GetDriversLicense
        /// runs. Reading it after a call returns the cleaned name, not the value that was assigned.
        /// </summary>
        public string FirstName { get; set; }

        /// <summary>
        /// May be left empty. An empty middle name makes EncodeMidName derive the middle code from
        /// the first name instead. Like the other names, it is overwritten with its cleaned form
        /// during generation.
        /// </summary>
        public string MidName { get; set; }

        /// <summary>
        /// Only its first character appears as a letter in the number. The rest is reduced to at
        /// most three digits by EncodeLastName.
        /// </summary>
        public string LastName { get; set; }

        /// <summary>
        /// Only Month and Day are read, in FindDOBCode, so the year and the time of day have no
        /// effect. If it is never set, it keeps the DateTime default, whose month and day are
        /// January 1.
        /// </summary>
        public DateTime DOB { get; set; }
        #endregion

        #region public methods
        /// <summary>
        /// Returns true when the entered number matches the one generated from the current name and
        /// birth-date properties. All non-alphanumeric characters are removed from both numbers
        /// first, so spacing and dashes in the entered value do not matter. Everything except the
        /// last three characters must match exactly. The last three must be within 9 of each other
        /// as numbers.
        /// </summary>
        public bool IsValidDriversLicense(string sDL) {
            // Null and empty input fails at once. This happens before the generated number is
            // built, so in this case the name properties are left as the caller set them.
            if (string.IsNullOrEmpty(sDL))
                return false;

            // Generation runs first. It strips non-alphanumeric characters from FirstName, MidName
            // and LastName in place, so those properties are changed by this call.
            string sNewDL = GetDriversLicense();

            // An empty result means FirstName or LastName was empty or a name could not be coded. The comparison below then has
            // nothing to compare against.
            if (string.IsNullOrEmpty(sNewDL))
                return false;

            // Cleaning makes entered forms such as "S530-123-456-789" and "S530 123 456 789"
            // compare alike. The == test further down is an ordinal string comparison, so the
            // leading letter must also agree in case after cleaning, and the generated side is
            // upper case.
            sDL = cFormatter.GetAlphaNumericOnly(sDL);
            // The generated value carries spaces between its five groups. It is cleaned the same
            // way as the entered value, so both sides are compared in the same form.
            sNewDL = cFormatter.GetAlphaNumericOnly(sNewDL);

            // The entered value needs at least three characters, so that the split into a body and
            // a three-digit tail below cannot go out of range. A generated number is never this
            // short: it has one letter and twelve digits once spaces are removed.
            if (sDL.Length < 3)
                return false;

            // A tail that does not parse becomes -1. For example, "12A" is -1, which is more than
            // 9 away from any generated tail from 010 upward. It can only pass against a generated
            // tail of 000 to 008.
            int iDLID = cNull.ToSysInt32(sDL.Substring(sDL.Length - 3), -1);
            // The generated tail is always the three-digit date code taken from the table, so it
            // never falls back to -1. For a birth date of January 1 it parses to 2, and for
            // December 31 to 998.
            int iNewDLID = cNull.ToSysInt32(sNewDL.Substring(sNewDL.Length - 3), -1);

            // After this point both values hold only the leading letter and the first nine digits.
            // For example, "S530 123 456 789" gives the body "S530123456" and the tail 789.
            sDL = sDL.Substring(0, sDL.Length - 3);
            // Both tails are cut off first. The equality test below then covers the letter, the
            // last-name digits and both name codes exactly, while the date code is checked only by
            // the numeric tolerance.
            sNewDL = sNewDL.Substring(0, sNewDL.Length - 3);

            //3 decimal digit, compare 9 in total
            if (sDL == sNewDL && Math.Abs(iDLID - iNewDLID) < 10)
                return true;

            // Reached when the letter or any of the first nine digits differ, or when the tails
            // are 10 or more apart. Example: a generated tail of 002 (January 1) accepts an
            // entered 010 (January 3 in the table, difference 8) but rejects 012 (January 4,
            // difference 10).
            return false;
        }        

        /// <summary>
        /// Builds the number as "L DDD DDD DDD DDD" in upper case. The parts are the last-name
        /// letter and its three digits, the first-name code, the middle-name code, and the birth
        /// month-and-day code. Returns an empty string when FirstName or LastName is empty or a
        /// name cannot be coded from the tables. MidName may be empty.
        /// </summary>
        public string GetDriversLicense() {
            // IsNullOrEmpty catches null as well as empty, so from here GetAlphaNumericOnly is
            // never handed a null first or last name. MidName is not checked before it is cleaned.
            if (string.IsNullOrEmpty(FirstName) || string.IsNullOrEmpty(LastName))
                return string.Empty;

            //format all names
            FirstName = cFormatter.GetAlphaNumericOnly(FirstName);
            // The cleaned names are written back to the properties. EncodeLastName and
            // EncodeMidName read the properties rather than parameters, so this write must happen
            // before they run.
            MidName = cFormatter.GetAlphaNumericOnly(MidName);
            // LastName is cleaned last of the three. EncodeLastName reads only this property and
            // takes its first character as the letter of the number.
            LastName = cFormatter.GetAlphaNumericOnly(LastName);            

            // The names are checked again because cleaning may leave one of them empty.
            // EncodeLastName reads the first character with Substring(0, 1), which needs at least
            // one character, and FindBestNamePrefix needs something to match.
            if (string.IsNullOrEmpty(FirstName) || string.IsNullOrEmpty(LastName))
                return string.Empty;

            // EncodeLastName always returns exactly four characters: the kept first character,
            // then three digits padded with 0s or cut as needed. This fixed length makes the
            // letter-and-digits split in the return line safe.
            string sLastName = EncodeLastName();
            // The first-name prefix is also passed to EncodeMidName, which needs its length when
            // there is no middle name.
            PrefixCode oFirstNamePrefix = FindBestNamePrefix(FirstName);
            // Null means no table prefix matched the start of the first name, for example a first
            // name that begins with a digit. The whole number is then abandoned, and an empty
            // string is returned.
            if (oFirstNamePrefix == null)
                return string.Empty;
            // EncodeMidName returns null when its lookup finds nothing. That result is only tested
            // after EncodeDOB has run. The order does not matter, because EncodeDOB only reads DOB
            // and the table.
            string sMidName = EncodeMidName(MidName, oFirstNamePrefix);            
            // EncodeDOB always gives a three-digit code, because the date table has a row for
            // every month and day. Full example: last name Smith, first name John, no middle name,
            // born March 15 gives "S 530 429 000 197".
            string sDOB = EncodeDOB();
            // A null middle code ends generation with an empty string. For example, a first name
            // "Jo3" with no middle name matches "jo". The character after it is "3", which has no
            // row in the single-letter table, so the lookup returns null.
            if (sMidName == null)
                return string.Empty;

            // Substring(0, 1) and Substring(1) split the four-character last-name code into its
            // letter and its three digits. For example, "S530" becomes "S 530".
            return (sLastName.Substring(0, 1) + " " + sLastName.Substring(1) + " " + oFirstNamePrefix.Code + " " + sMidName + " " + sDOB).ToUpper();
        }
        #endregion

        #region private methods
        /// <summary>
        /// Middle names are looked up in the same prefix table as first names, so a given middle
        /// name gets a code from 027 to 999. With no middle name, the code comes from the first
        /// name instead, from 000 to 026.
        /// </summary>
        private string EncodeMidName(string sMidName, PrefixCode oFirstNamePrefix) {
            // Holds the result of whichever branch runs. A null result from either lookup is
            // passed straight back to the caller, which treats it as failure.
            PrefixCode oEncodingCode = null;

            // The test reads the MidName property, while the lookup uses the parameter. Both hold
            // the same value as the method is called from GetDriversLicense.
            if (!string.IsNullOrEmpty(MidName)) {                
                // Example: the middle name "Lee" has the candidates "l", "le" and "lee". The
                // three-letter "lee" wins and gives 497. "Ann" has only "a" and "an", so "an"
                // gives 067. This call also overwrites m_sSearchValue with the middle name.
                oEncodingCode = FindBestNamePrefix(sMidName);
                // Null here means no table prefix matches the start of the middle name, for
                // example when it begins with a digit.
                return oEncodingCode == null ? null : oEncodingCode.Code;
            }
            else {
                //If the first name has a value 027-999 (the second character was used in #4), no multiple 
                //initials, and no initials. 
                if (oFirstNamePrefix.Prefix.Length == FirstName.Length)
                    return "000";

                // Otherwise the single letter right after the matched prefix is looked up in the
                // 001 to 026 table. For example, "Bob" matches "bo", the letter left is "b", and
                // the code is 002. m_sSearchValue must be set before Find, because FindPrefixCode
                // reads it.
                m_sSearchValue = FirstName.Substring(oFirstNamePrefix.Prefix.Length, 1);
                // FindPrefixCode lower-cases both sides, so an upper- or mixed-case letter taken
                // from FirstName still matches the lower-case table. Example: "Johnny" skips
                // "john", because the lengths differ, and matches "joh". The next letter is "n",
                // giving 014. "Edwards" matches "edw", the next letter is "a", and the code is
                // 001.
                oEncodingCode = MDMidNameCode.Find(this.FindPrefixCode);
                // The lookup can return null only when the character after the matched prefix is
                // not one of the letters a to z, for example a digit.
                return oEncodingCode == null ? null : oEncodingCode.Code;
            }                      
        }

        /// <summary>
        /// Phonetic code for the last name: the first letter kept as written, followed by exactly
        /// three digits. The steps run in this order: map letters to digits, collapse repeats, put
        /// back the first letter, drop the 0s, then pad or cut to four characters. Collapsing
        /// before the 0s are dropped means two equal sounds separated by a vowel both survive. For
        /// example, "Smith" becomes 25030, then "S5030", then "S53", then "S530". Another example,
        /// "Pfister": the letters map to 1102306, collapse to 102306, and become "P02306", then
        /// "P236". The F is absorbed because it shares the P's digit.
        /// </summary>
        private string EncodeLastName() {
            // Vowels and W, Y and H all map to 0. The 0s act as separators until the collapse
            // step, and are removed afterwards.
            string sResult = LastName.ToUpper();
            // Spaces are dropped before the mapping. Otherwise a space could sit between two equal
            // digits and keep them from collapsing, and it would stay in the code.
            sResult = sResult.Replace(" ", "");
            // Each Replace maps one letter to a digit. No call targets a digit, so a letter that
            // has already been converted is never converted again, and the order of these calls
            // does not change the result. Digits already in the name pass through unchanged.
            sResult = sResult.Replace("A", "0");
            sResult = sResult.Replace("E", "0");
            sResult = sResult.Replace("I", "0");
            sResult = sResult.Replace("O", "0");
            sResult = sResult.Replace("U", "0");
            sResult = sResult.Replace("W", "0");
            sResult = sResult.Replace("Y", "0");
            // W and H share 0 with the vowels, so they also keep two equal sounds apart. In
            // "Ashcroft", the S and C both map to 2 with the H's 0 between them. The string is
            // 02026013, which becomes A2026013, then A22613, and finally A226.
            sResult = sResult.Replace("H", "0");


            // B, P, F and V share digit 1, so adjacent pairs such as "bb", "pf" or "vb" collapse
            // to a single 1 in the next step.
            sResult = sResult.Replace("B", "1");
            sResult = sResult.Replace("P", "1");
            sResult = sResult.Replace("F", "1");
            sResult = sResult.Replace("V", "1");

            // Eight letters share digit 2. Example: "Jackson" maps to 2022205, where C, K and S
            // form one run. That run collapses to give 20205, then J0205 once the letter is
            // restored, J25 without the 0s, and J250 after padding.
            sResult = sResult.Replace("C", "2");
            sResult = sResult.Replace("S", "2");
            sResult = sResult.Replace("K", "2");
            sResult = sResult.Replace("G", "2");
            sResult = sResult.Replace("J", "2");
            sResult = sResult.Replace("Q", "2");
            sResult = sResult.Replace("X", "2");
            sResult = sResult.Replace("Z", "2");

            // D and T share 3. Example: "Scott" maps to 22033 and collapses to 203. That becomes
            // S03, then S3, then S300. The C is absorbed into the kept S, and the double T counts
            // only once.
            sResult = sResult.Replace("D", "3");
            sResult = sResult.Replace("T", "3");
            sResult = sResult.Replace("L", "4");
            // M and N share 5. Example: "Mann" maps to 5055 and collapses to 505, then becomes
            // M05, M5 and finally M500.
            sResult = sResult.Replace("M", "5");
            sResult = sResult.Replace("N", "5");
            // R is the only letter mapped to 6, and L the only one mapped to 4. Any character
            // outside A to Z that reaches this point has no Replace call and stays in the string
            // as it is.
            sResult = sResult.Replace("R", "6");

            // Collapsing runs over the whole digit string, including the first position. The first
            // character's digit can therefore absorb the letters that follow it with the same
            // digit, just before it is itself replaced by the letter.
            sResult = RemoveRepeatingChars(sResult);

            // The first coded digit is replaced by the original first letter, so the letter is
            // never collapsed or dropped. For example, "Adams" maps to 03052 and then becomes
            // "A3052". This letter keeps the case of LastName; the caller upper-cases the whole
            // number.
            if (sResult.Length > 1)
                sResult = LastName.Substring(0, 1) + sResult.Substring(1);
            else
                sResult = LastName.Substring(0, 1);

            // The 0s are removed only after the first letter is restored, so a leading vowel is
            // still kept. For example, "A3052" becomes "A352".
            sResult = sResult.Replace("0", "");

            // Short names are padded with 0s to reach letter plus three digits. For example, "Lee"
            // becomes "L" and then "L000".
            sResult = sResult.PadRight(4, '0');

            // Names with more than three coded digits are cut here. Example: "Washington" maps to
            // 0020052305 and collapses to 02052305. It becomes W2052305 with the letter restored,
            // then W25235 without the 0s, and is cut to W252.
            return sResult.Substring(0, 4); //return at most 4 digits            
        }

        /// <summary>
        /// Predicate for List.Find. It matches on month and day only; the year of DOB is ignored.
        /// </summary>
        private bool FindDOBCode(DOBMonthCode o) {
            // The predicate reads this instance's DOB on every call, so changing DOB between two
            // lookups changes which row matches. The year plays no part in the test.
            return (o.Month == this.DOB.Month && o.Day == this.DOB.Day);
        }

        /// <summary>
        /// The table has an entry for every month and day, including February 29, so any DateTime
        /// finds a code. An unset DOB is January 1 and gives 002. The codes are not evenly spaced,
        /// so they cannot be computed from the date and must come from the table.
        /// </summary>
        private string EncodeDOB() {
            // Example: a DOB of March 15 in any year selects the row (3, 15) and gives 197.
            // December 31 gives 998, and a leap-day birth date gives 156.
            DOBMonthCode oSearchCode = MDDOBMonthCode.Find(this.FindDOBCode);
            // Code is read without a null check. This works because every Month and Day that a
            // DateTime can hold has a row in the table.
            return oSearchCode.Code;
        }

        /// <summary>
        /// Collapses every run of one repeated character to a single copy, for each character that
        /// occurs. For example, "1102306" becomes "102306", and "5553" becomes "53". An empty
        /// string is returned as it is.
        /// </summary>
        public string RemoveRepeatingChars (string sValue) {
            // These three working variables are reused on each pass: the current character, that
            // character as a string, and the same character doubled.
            char cValue;
            string sValue1, sValue2;
            // The argument must not be null, because the loop reads sOriginal.Length.
            string sOriginal = sValue;

            // The loop walks a copy of the original string, so changing sValue inside the loop
            // does not disturb the loop index.
            for (int i = 0; i < sOriginal.Length; i++) {
                // A character that occurs several times is processed once for each occurrence.
                // After the first pass its runs are already single, so later passes find nothing
                // left to replace.
                cValue = sOriginal[i];
                sValue1 = cValue.ToString();
                sValue2 = sValue1 + sValue1;

                // Replace runs repeatedly until no doubled pair is left, because one pass over
                // "555" only gives "55".
                while (sValue.Contains(sValue2)) 
                    sValue = sValue.Replace(sValue2, sValue1);
            }
            
            // Runs of different characters are left alone, so "1212" stays as it is while "1122"
            // becomes "12". The result is never longer than the input.
            return sValue;
        }

        /// <summary>
        /// Predicate for List.Find and FindAll. Neither can take an extra argument, so the value
        /// being searched for is passed through m_sSearchValue, which must be set before each
        /// search. The match is case-insensitive, so mixed-case names match the lower-case table.
        /// </summary>
        private bool FindPrefixCode(PrefixCode o) {
            // The search value must be at least as long as the prefix. That is why "jo" is not a
            // candidate for the first name "J", which matches only "j". StartsWith with a single
            // string argument and the two ToLower calls all use the current culture.
            return this.m_sSearchValue.ToLower().StartsWith(o.Prefix.ToLower());
        }     

        /// <summary>
        /// Orders prefixes by length and then by string comparison. Null prefixes sort first. Ties
        /// between prefixes of the same length are broken with String.CompareTo, which is
        /// culture-sensitive.
        /// </summary>
        private static int CompareByLength(PrefixCode x, PrefixCode y) {
            // Null prefixes are handled here so that sorting never reads Length on a null Prefix.
            // Two nulls count as equal.
            if (x.Prefix == null) {
                if (y.Prefix == null)
                    return 0;
                else
                    return -1;
            }
            else {
                // A null prefix sorts before any non-null one, so after the Reverse in
                // FindBestNamePrefix it would come last.
                if (y.Prefix == null)
                    return 1;
                else {
                    // Length is compared first, so that after the Reverse in FindBestNamePrefix
                    // the longest matches come first.
                    int retval = x.Prefix.Length.CompareTo(y.Prefix.Length);
                    // Equal lengths fall back to comparing the text. Candidates for one name are
                    // all prefixes of that same name, so two of equal length are the same text.
                    // The tie-break therefore decides nothing between distinct candidates.
                    if (retval != 0)
                        return retval;
                    else
                        return x.Prefix.CompareTo(y.Prefix);
                }
            }
        }

        /// <summary>
        /// Picks the code for a name from all table prefixes the name starts with. The first
        /// candidate, taken longest first, that either equals the whole name in length or is at
        /// most three characters long wins. This means a full-name entry such as "edward" only
        /// applies to a name of exactly that length. For example, "Edward" gets 189. "Edwards" also
        /// matches "edward", but the lengths differ, so it skips it and takes "edw", giving 188.
        /// "Ed" matches "ed" and gets 165. If nothing matches, for example a name starting with a
        /// digit, the result is null.
        /// </summary>
        private PrefixCode FindBestNamePrefix(string sValue) {
            // The search value is stored before FindAll, because the predicate can only read it
            // from this field. It stays set after the method returns, until the next search
            // overwrites it.
            m_sSearchValue = sValue;
            // The search value is the cleaned name. FindPrefixCode compares it without regard to
            // case.
            List<PrefixCode> oPrefixCodes = this.MDFirstNameCode.FindAll(this.FindPrefixCode);
                
            //Sort in decending order, i.e.  BRI > BR > B
            oPrefixCodes.Sort(CompareByLength);
            // After sorting ascending, Reverse puts the longest and last-sorted prefix first. For
            // example, for "Brian" the order is "br", "b".
            oPrefixCodes.Reverse();  

            //returns the first in the list
            PrefixCode currentCode = null;

            // Candidates are walked longest first, so a full-name row is tried before any
            // three-letter row. Every candidate of three letters or fewer is accepted at once, so
            // the loop stops at the first such candidate. Example: "Jameson" skips "james",
            // because 5 is not 7, and takes "jam" (366). "Henryk" skips "henry" and takes "he"
            // (302), because there is no "hen" row.
            foreach (PrefixCode oPrefix in oPrefixCodes) {                
                currentCode = oPrefix;

                //first pref code we found that matches the input exactly
                //or
                //find the first pref code with length less or equal to 3 in the array
                if (currentCode.Prefix.Length == sValue.Length || currentCode.Prefix.Length <= 3)
                    return currentCode;
            }

            // Reached only when no candidate met either condition. It is null when the list was
            // empty, and otherwise it is the last, shortest candidate. Every letter a to z has a
            // one-letter entry, so a name starting with a letter always returns here or earlier.
            return currentCode;
        }
        #endregion

    #region private members
        /// <summary>
        /// Entries are looked up by prefix, not by position, so the order of entries in these
        /// tables does not affect the result.
        /// </summary>
        private List<PrefixCode> MDFirstNameCode;
        /// <summary>
        /// MDFirstNameCode serves both first and middle names. MDMidNameCode is used only for the
        /// single letter in the no-middle-name case. All three lists are filled by the constructor.
        /// </summary>
        private List<PrefixCode> MDMidNameCode;
        /// <summary>
        /// This table is searched with FindDOBCode rather than FindPrefixCode, so date lookups
        /// neither read nor change m_sSearchValue.
        /// </summary>
        private List<DOBMonthCode> MDDOBMonthCode;

        /// <summary>
        /// Shared input for FindPrefixCode. It is overwritten by FindBestNamePrefix and
        /// EncodeMidName. Each instance keeps its own value, so one instance should not be used by
        /// two callers at the same time.
        /// </summary>
        private string m_sSearchValue;
    #endregion
      
        /// <summary>
        /// Prefix to code table used for both first and middle names. Every single letter and every
        /// two-letter pair has an entry, plus some three-letter and full-name entries. Prefixes are
        /// lower case, and codes are three-character strings so that leading zeros are kept.
        /// </summary>
        void SetupFirstNameCode() {
            // Rows are added in alphabetical order of prefix. Each code is one more than the one
            // before it, running from 027 for "a" to 999 for "zz" over 973 rows.
            this.MDFirstNameCode = new List<PrefixCode>(); 
            // Example: the first name "Amy" has the candidates "a" and "am". The two-letter "am"
            // wins and gives 066. With no middle name, the letter after it is "y", giving 025.
            this.MDFirstNameCode.Add(new PrefixCode("a","027"));
            this.MDFirstNameCode.Add(new PrefixCode("aa","028"));
            this.MDFirstNameCode.Add(new PrefixCode("ab","029"));
            this.MDFirstNameCode.Add(new PrefixCode("ac","030"));
            this.MDFirstNameCode.Add(new PrefixCode("ad","031"));
            this.MDFirstNameCode.Add(new PrefixCode("ae","032"));
            this.MDFirstNameCode.Add(new PrefixCode("af","033"));
            this.MDFirstNameCode.Add(new PrefixCode("ag","034"));
            this.MDFirstNameCode.Add(new PrefixCode("ah","035"));
            this.MDFirstNameCode.Add(new PrefixCode("ai","036"));
            this.MDFirstNameCode.Add(new PrefixCode("aj","037"));
            this.MDFirstNameCode.Add(new PrefixCode("ak","038"));
            this.MDFirstNameCode.Add(new PrefixCode("al","039"));
            // Under "al" the table adds three-letter rows. "Alice" takes "ali" (048) and "Alfred"
            // takes "alf" (045). A plain "Al" takes "al" (039), and with no middle name it gets
            // 000, because that prefix covers the whole name.
            this.MDFirstNameCode.Add(new PrefixCode("ala","040"));
            this.MDFirstNameCode.Add(new PrefixCode("alb","041"));
            this.MDFirstNameCode.Add(new PrefixCode("alc","042"));
            this.MDFirstNameCode.Add(new PrefixCode("ald","043"));
            this.MDFirstNameCode.Add(new PrefixCode("ale","044"));
            this.MDFirstNameCode.Add(new PrefixCode("alf","045"));
            this.MDFirstNameCode.Add(new PrefixCode("alg","046"));
            this.MDFirstNameCode.Add(new PrefixCode("alh","047"));
            this.MDFirstNameCode.Add(new PrefixCode("ali","048"));
            this.MDFirstNameCode.Add(new PrefixCode("alj","049"));
            this.MDFirstNameCode.Add(new PrefixCode("alk","050"));
            this.MDFirstNameCode.Add(new PrefixCode("all","051"));
            this.MDFirstNameCode.Add(new PrefixCode("alm","052"));
            this.MDFirstNameCode.Add(new PrefixCode("aln","053"));
            this.MDFirstNameCode.Add(new PrefixCode("alo","054"));
            this.MDFirstNameCode.Add(new PrefixCode("alp","055"));
            this.MDFirstNameCode.Add(new PrefixCode("alq","056"));
            this.MDFirstNameCode.Add(new PrefixCode("alr","057"));
            this.MDFirstNameCode.Add(new PrefixCode("als","058"));
            this.MDFirstNameCode.Add(new PrefixCode("alt","059"));
            this.MDFirstNameCode.Add(new PrefixCode("alu","060"));
            this.MDFirstNameCode.Add(new PrefixCode("alv","061"));
            this.MDFirstNameCode.Add(new PrefixCode("alw","062"));
            this.MDFirstNameCode.Add(new PrefixCode("alx","063"));
            this.MDFirstNameCode.Add(new PrefixCode("aly","064"));
            this.MDFirstNameCode.Add(new PrefixCode("alz","065"));
            // After the "al" block the two-letter rows resume at "am". "Anna" therefore gets "an"
            // (067), and with no middle name the next letter, "n", gives 014.
            this.MDFirstNameCode.Add(new PrefixCode("am","066"));
            this.MDFirstNameCode.Add(new PrefixCode("an","067"));
            this.MDFirstNameCode.Add(new PrefixCode("ao","068"));
            this.MDFirstNameCode.Add(new PrefixCode("ap","069"));
            this.MDFirstNameCode.Add(new PrefixCode("aq","070"));
            this.MDFirstNameCode.Add(new PrefixCode("ar","071"));
            this.MDFirstNameCode.Add(new PrefixCode("as","072"));
            this.MDFirstNameCode.Add(new PrefixCode("at","073"));
            this.MDFirstNameCode.Add(new PrefixCode("au","074"));
            this.MDFirstNameCode.Add(new PrefixCode("av","075"));
            this.MDFirstNameCode.Add(new PrefixCode("aw","076"));
            this.MDFirstNameCode.Add(new PrefixCode("ax","077"));
            this.MDFirstNameCode.Add(new PrefixCode("ay","078"));
            this.MDFirstNameCode.Add(new PrefixCode("az","079"));
			// The "b" block has only one- and two-letter rows, so "Brian" and "Bradley" both get
			// "br" (098). With no middle name they differ in the middle code: "Brian" takes the
			// letter "i" (009) and "Bradley" the letter "a" (001).
			this.MDFirstNameCode.Add(new PrefixCode("b","080"));
			this.MDFirstNameCode.Add(new PrefixCode("ba","081"));
			this.MDFirstNameCode.Add(new PrefixCode("bb","082"));
			this.MDFirstNameCode.Add(new PrefixCode("bc","083"));
			this.MDFirstNameCode.Add(new PrefixCode("bd","084"));
			this.MDFirstNameCode.Add(new PrefixCode("be","085"));
			this.MDFirstNameCode.Add(new PrefixCode("bf","086"));
			this.MDFirstNameCode.Add(new PrefixCode("bg","087"));
			this.MDFirstNameCode.Add(new PrefixCode("bh","088"));
			this.MDFirstNameCode.Add(new PrefixCode("bi","089"));
			this.MDFirstNameCode.Add(new PrefixCode("bj","090"));
			this.MDFirstNameCode.Add(new PrefixCode("bk","091"));
			this.MDFirstNameCode.Add(new PrefixCode("bl","092"));
			this.MDFirstNameCode.Add(new PrefixCode("bm","093"));
			this.MDFirstNameCode.Add(new PrefixCode("bn","094"));
			this.MDFirstNameCode.Add(new PrefixCode("bo","095"));
			this.MDFirstNameCode.Add(new PrefixCode("bp","096"));
			this.MDFirstNameCode.Add(new PrefixCode("bq","097"));
			this.MDFirstNameCode.Add(new PrefixCode("br","098"));
			this.MDFirstNameCode.Add(new PrefixCode("bs","099"));
			this.MDFirstNameCode.Add(new PrefixCode("bt","100"));
			this.MDFirstNameCode.Add(new PrefixCode("bu","101"));
			this.MDFirstNameCode.Add(new PrefixCode("bv","102"));
			this.MDFirstNameCode.Add(new PrefixCode("bw","103"));
			this.MDFirstNameCode.Add(new PrefixCode("bx","104"));
			this.MDFirstNameCode.Add(new PrefixCode("by","105"));
			this.MDFirstNameCode.Add(new PrefixCode("bz","106"));
            // Examples from this block: "Carl" takes "ca" (108), and "Christopher" takes "ch"
            // (115). Neither has a longer row to prefer.
            this.MDFirstNameCode.Add(new PrefixCode("c","107"));
            this.MDFirstNameCode.Add(new PrefixCode("ca","108"));
            this.MDFirstNameCode.Add(new PrefixCode("cb","109"));
            this.MDFirstNameCode.Add(new PrefixCode("cc","110"));
            this.MDFirstNameCode.Add(new PrefixCode("cd","111"));
            this.MDFirstNameCode.Add(new PrefixCode("ce","112"));
            this.MDFirstNameCode.Add(new PrefixCode("cf","113"));
            this.MDFirstNameCode.Add(new PrefixCode("cg","114"));
            this.MDFirstNameCode.Add(new PrefixCode("ch","115"));
            this.MDFirstNameCode.Add(new PrefixCode("ci","116"));
            this.MDFirstNameCode.Add(new PrefixCode("cj","117"));
            this.MDFirstNameCode.Add(new PrefixCode("ck","118"));
            this.MDFirstNameCode.Add(new PrefixCode("cl","119"));
            this.MDFirstNameCode.Add(new PrefixCode("cm","120"));
            this.MDFirstNameCode.Add(new PrefixCode("cn","121"));
            this.MDFirstNameCode.Add(new PrefixCode("co","122"));
            this.MDFirstNameCode.Add(new PrefixCode("cp","123"));
            this.MDFirstNameCode.Add(new PrefixCode("cq","124"));
            this.MDFirstNameCode.Add(new PrefixCode("cr","125"));
            this.MDFirstNameCode.Add(new PrefixCode("cs","126"));
            this.MDFirstNameCode.Add(new PrefixCode("ct","127"));
            this.MDFirstNameCode.Add(new PrefixCode("cu","128"));
            this.MDFirstNameCode.Add(new PrefixCode("cv","129"));
            this.MDFirstNameCode.Add(new PrefixCode("cw","130"));
            this.MDFirstNameCode.Add(new PrefixCode("cx","131"));
            this.MDFirstNameCode.Add(new PrefixCode("cy","132"));
            this.MDFirstNameCode.Add(new PrefixCode("cz","133"));
            // Examples: "David" takes "da" (135), and "Dorothy" takes "do" (149). With no middle
            // name, the letters "v" and "r" give 022 and 018.
            this.MDFirstNameCode.Add(new PrefixCode("d","134"));
            this.MDFirstNameCode.Add(new PrefixCode("da","135"));
            this.MDFirstNameCode.Add(new PrefixCode("db","136"));
            this.MDFirstNameCode.Add(new PrefixCode("dc","137"));
            this.MDFirstNameCode.Add(new PrefixCode("dd","138"));
            this.MDFirstNameCode.Add(new PrefixCode("de","139"));
            this.MDFirstNameCode.Add(new PrefixCode("df","140"));
            this.MDFirstNameCode.Add(new PrefixCode("dg","141"));
            this.MDFirstNameCode.Add(new PrefixCode("dh","142"));
            this.MDFirstNameCode.Add(new PrefixCode("di","143"));
            this.MDFirstNameCode.Add(new PrefixCode("dj","144"));
            this.MDFirstNameCode.Add(new PrefixCode("dk","145"));
            this.MDFirstNameCode.Add(new PrefixCode("dl","146"));
            this.MDFirstNameCode.Add(new PrefixCode("dm","147"));
            this.MDFirstNameCode.Add(new PrefixCode("dn","148"));
            this.MDFirstNameCode.Add(new PrefixCode("do","149"));
            this.MDFirstNameCode.Add(new PrefixCode("dp","150"));
            this.MDFirstNameCode.Add(new PrefixCode("dq","151"));
            this.MDFirstNameCode.Add(new PrefixCode("dr","152"));
            this.MDFirstNameCode.Add(new PrefixCode("ds","153"));
            this.MDFirstNameCode.Add(new PrefixCode("dt","154"));
            this.MDFirstNameCode.Add(new PrefixCode("du","155"));
            this.MDFirstNameCode.Add(new PrefixCode("dv","156"));
            this.MDFirstNameCode.Add(new PrefixCode("dw","157"));
            this.MDFirstNameCode.Add(new PrefixCode("dx","158"));
            this.MDFirstNameCode.Add(new PrefixCode("dy","159"));
            this.MDFirstNameCode.Add(new PrefixCode("dz","160"));
            // The "e" block holds three-letter rows under "ed" and "el", and full-name rows for
            // "edward", "elizabeth" and "ellen". Names outside those branches, such as "Eve", stop
            // at two letters: "ev" gives 238.
            this.MDFirstNameCode.Add(new PrefixCode("e","161"));
            this.MDFirstNameCode.Add(new PrefixCode("ea","162"));
            this.MDFirstNameCode.Add(new PrefixCode("eb","163"));
            this.MDFirstNameCode.Add(new PrefixCode("ec","164"));
            this.MDFirstNameCode.Add(new PrefixCode("ed","165"));
            // Example: "Edwin" takes "edw" (188), the same code as "Edwards". With no middle name
            // they are told apart by the next letter: "i" gives 009 for Edwin and "a" gives 001
            // for Edwards.
            this.MDFirstNameCode.Add(new PrefixCode("eda","166"));
            this.MDFirstNameCode.Add(new PrefixCode("edb","167"));
            this.MDFirstNameCode.Add(new PrefixCode("edc","168"));
            this.MDFirstNameCode.Add(new PrefixCode("edd","169"));
            this.MDFirstNameCode.Add(new PrefixCode("ede","170"));
            this.MDFirstNameCode.Add(new PrefixCode("edf","171"));
            this.MDFirstNameCode.Add(new PrefixCode("edg","172"));
            this.MDFirstNameCode.Add(new PrefixCode("edh","173"));
            this.MDFirstNameCode.Add(new PrefixCode("edi","174"));
            this.MDFirstNameCode.Add(new PrefixCode("edj","175"));
            this.MDFirstNameCode.Add(new PrefixCode("edk","176"));
            this.MDFirstNameCode.Add(new PrefixCode("edl","177"));
            this.MDFirstNameCode.Add(new PrefixCode("edm","178"));
            this.MDFirstNameCode.Add(new PrefixCode("edn","179"));
            this.MDFirstNameCode.Add(new PrefixCode("edo","180"));
            this.MDFirstNameCode.Add(new PrefixCode("edp","181"));
            this.MDFirstNameCode.Add(new PrefixCode("edq","182"));
            this.MDFirstNameCode.Add(new PrefixCode("edr","183"));
            this.MDFirstNameCode.Add(new PrefixCode("eds","184"));
            this.MDFirstNameCode.Add(new PrefixCode("edt","185"));
            this.MDFirstNameCode.Add(new PrefixCode("edu","186"));
            this.MDFirstNameCode.Add(new PrefixCode("edv","187"));
            this.MDFirstNameCode.Add(new PrefixCode("edw","188"));
            // This row is chosen only for a six-character name that starts with "edward", ignoring
            // case, which means "Edward" itself. With no middle name that name gets 000, because
            // the prefix covers the whole name.
            this.MDFirstNameCode.Add(new PrefixCode("edward","189"));
            this.MDFirstNameCode.Add(new PrefixCode("edx","190"));
            this.MDFirstNameCode.Add(new PrefixCode("edy","191"));
            this.MDFirstNameCode.Add(new PrefixCode("edz","192"));
            this.MDFirstNameCode.Add(new PrefixCode("ee","193"));
            this.MDFirstNameCode.Add(new PrefixCode("ef","194"));
            this.MDFirstNameCode.Add(new PrefixCode("eg","195"));
            this.MDFirstNameCode.Add(new PrefixCode("eh","196"));
            this.MDFirstNameCode.Add(new PrefixCode("ei","197"));
            this.MDFirstNameCode.Add(new PrefixCode("ej","198"));
            this.MDFirstNameCode.Add(new PrefixCode("ek","199"));
            // Examples: "El" takes "el" (200), because the lengths are equal, and "Elaine" takes
            // "ela" (201).
            this.MDFirstNameCode.Add(new PrefixCode("el","200"));
            this.MDFirstNameCode.Add(new PrefixCode("ela","201"));
            this.MDFirstNameCode.Add(new PrefixCode("elb","202"));
            this.MDFirstNameCode.Add(new PrefixCode("elc","203"));
            this.MDFirstNameCode.Add(new PrefixCode("eld","204"));
            this.MDFirstNameCode.Add(new PrefixCode("ele","205"));
            this.MDFirstNameCode.Add(new PrefixCode("elf","206"));
            this.MDFirstNameCode.Add(new PrefixCode("elg","207"));
            this.MDFirstNameCode.Add(new PrefixCode("elh","208"));
            this.MDFirstNameCode.Add(new PrefixCode("eli","209"));
            // "Elizabeth" matches this row exactly and gets 210. "Eliza" takes "eli" (209).
            // "Elisabeth" also takes "eli" (209), because this spelling does not start with
            // "elizabeth".
            this.MDFirstNameCode.Add(new PrefixCode("elizabeth","210"));
            this.MDFirstNameCode.Add(new PrefixCode("elj","211"));
            this.MDFirstNameCode.Add(new PrefixCode("elk","212"));
            this.MDFirstNameCode.Add(new PrefixCode("ell","213"));
            // "Ellen" matches this row and gets 214. "Ella" takes "ell" (213), and so does
            // "Ellena", which skips "ellen" because 5 is not 6.
            this.MDFirstNameCode.Add(new PrefixCode("ellen","214"));
            this.MDFirstNameCode.Add(new PrefixCode("elm","215"));
            this.MDFirstNameCode.Add(new PrefixCode("eln","216"));
            this.MDFirstNameCode.Add(new PrefixCode("elo","217"));
            this.MDFirstNameCode.Add(new PrefixCode("elp","218"));
            this.MDFirstNameCode.Add(new PrefixCode("elq","219"));
            this.MDFirstNameCode.Add(new PrefixCode("elr","220"));
            this.MDFirstNameCode.Add(new PrefixCode("els","221"));
            this.MDFirstNameCode.Add(new PrefixCode("elt","222"));
            this.MDFirstNameCode.Add(new PrefixCode("elu","223"));
            this.MDFirstNameCode.Add(new PrefixCode("elv","224"));
            this.MDFirstNameCode.Add(new PrefixCode("elw","225"));
            this.MDFirstNameCode.Add(new PrefixCode("elx","226"));
            this.MDFirstNameCode.Add(new PrefixCode("ely","227"));
            this.MDFirstNameCode.Add(new PrefixCode("elz","228"));
            this.MDFirstNameCode.Add(new PrefixCode("em","229"));
            this.MDFirstNameCode.Add(new PrefixCode("en","230"));
            this.MDFirstNameCode.Add(new PrefixCode("eo","231"));
            this.MDFirstNameCode.Add(new PrefixCode("ep","232"));
            this.MDFirstNameCode.Add(new PrefixCode("eq","233"));
            this.MDFirstNameCode.Add(new PrefixCode("er","234"));
            this.MDFirstNameCode.Add(new PrefixCode("es","235"));
            this.MDFirstNameCode.Add(new PrefixCode("et","236"));
            this.MDFirstNameCode.Add(new PrefixCode("eu","237"));
            this.MDFirstNameCode.Add(new PrefixCode("ev","238"));
            this.MDFirstNameCode.Add(new PrefixCode("ew","239"));
            this.MDFirstNameCode.Add(new PrefixCode("ex","240"));
            this.MDFirstNameCode.Add(new PrefixCode("ey","241"));
            this.MDFirstNameCode.Add(new PrefixCode("ez","242"));
            // Examples: "Frank" takes "fr" (261), and "Fiona" takes "fi" (252).
            this.MDFirstNameCode.Add(new PrefixCode("f","243"));
            this.MDFirstNameCode.Add(new PrefixCode("fa","244"));
            this.MDFirstNameCode.Add(new PrefixCode("fb","245"));
            this.MDFirstNameCode.Add(new PrefixCode("fc","246"));
            this.MDFirstNameCode.Add(new PrefixCode("fd","247"));
            this.MDFirstNameCode.Add(new PrefixCode("fe","248"));
            this.MDFirstNameCode.Add(new PrefixCode("ff","249"));
            this.MDFirstNameCode.Add(new PrefixCode("fg","250"));
            this.MDFirstNameCode.Add(new PrefixCode("fh","251"));
            this.MDFirstNameCode.Add(new PrefixCode("fi","252"));
            this.MDFirstNameCode.Add(new PrefixCode("fj","253"));
            this.MDFirstNameCode.Add(new PrefixCode("fk","254"));
            this.MDFirstNameCode.Add(new PrefixCode("fl","255"));
            this.MDFirstNameCode.Add(new PrefixCode("fm","256"));
            this.MDFirstNameCode.Add(new PrefixCode("fn","257"));
            this.MDFirstNameCode.Add(new PrefixCode("fo","258"));
            this.MDFirstNameCode.Add(new PrefixCode("fp","259"));
            this.MDFirstNameCode.Add(new PrefixCode("fq","260"));
            this.MDFirstNameCode.Add(new PrefixCode("fr","261"));
            this.MDFirstNameCode.Add(new PrefixCode("fs","262"));
            this.MDFirstNameCode.Add(new PrefixCode("ft","263"));
            this.MDFirstNameCode.Add(new PrefixCode("fu","264"));
            this.MDFirstNameCode.Add(new PrefixCode("fv","265"));
            this.MDFirstNameCode.Add(new PrefixCode("fw","266"));
            this.MDFirstNameCode.Add(new PrefixCode("fx","267"));
            this.MDFirstNameCode.Add(new PrefixCode("fy","268"));
            this.MDFirstNameCode.Add(new PrefixCode("fz","269"));
            // Examples: "George" takes "ge" (275), and "Grace" takes "gr" (288).
            this.MDFirstNameCode.Add(new PrefixCode("g","270"));
            this.MDFirstNameCode.Add(new PrefixCode("ga","271"));
            this.MDFirstNameCode.Add(new PrefixCode("gb","272"));
            this.MDFirstNameCode.Add(new PrefixCode("gc","273"));
            this.MDFirstNameCode.Add(new PrefixCode("gd","274"));
            this.MDFirstNameCode.Add(new PrefixCode("ge","275"));
            this.MDFirstNameCode.Add(new PrefixCode("gf","276"));
            this.MDFirstNameCode.Add(new PrefixCode("gg","277"));
            this.MDFirstNameCode.Add(new PrefixCode("gh","278"));
            this.MDFirstNameCode.Add(new PrefixCode("gi","279"));
            this.MDFirstNameCode.Add(new PrefixCode("gj","280"));
            this.MDFirstNameCode.Add(new PrefixCode("gk","281"));
            this.MDFirstNameCode.Add(new PrefixCode("gl","282"));
            this.MDFirstNameCode.Add(new PrefixCode("gm","283"));
            this.MDFirstNameCode.Add(new PrefixCode("gn","284"));
            this.MDFirstNameCode.Add(new PrefixCode("go","285"));
            this.MDFirstNameCode.Add(new PrefixCode("gp","286"));
            this.MDFirstNameCode.Add(new PrefixCode("gq","287"));
            this.MDFirstNameCode.Add(new PrefixCode("gr","288"));
            this.MDFirstNameCode.Add(new PrefixCode("gs","289"));
            this.MDFirstNameCode.Add(new PrefixCode("gt","290"));
            this.MDFirstNameCode.Add(new PrefixCode("gu","291"));
            this.MDFirstNameCode.Add(new PrefixCode("gv","292"));
            this.MDFirstNameCode.Add(new PrefixCode("gw","293"));
            this.MDFirstNameCode.Add(new PrefixCode("gx","294"));
            this.MDFirstNameCode.Add(new PrefixCode("gy","295"));
            this.MDFirstNameCode.Add(new PrefixCode("gz","296"));
            this.MDFirstNameCode.Add(new PrefixCode("h","297"));
            this.MDFirstNameCode.Add(new PrefixCode("ha","298"));
            this.MDFirstNameCode.Add(new PrefixCode("hb","299"));
            this.MDFirstNameCode.Add(new PrefixCode("hc","300"));
            this.MDFirstNameCode.Add(new PrefixCode("hd","301"));
            this.MDFirstNameCode.Add(new PrefixCode("he","302"));
            // "Henry" matches this row and gets 303. Any longer name that starts with "henry"
            // falls back to "he" (302), because this branch has no three-letter rows.
            this.MDFirstNameCode.Add(new PrefixCode("henry","303"));
            this.MDFirstNameCode.Add(new PrefixCode("hf","304"));
            this.MDFirstNameCode.Add(new PrefixCode("hg","305"));
            this.MDFirstNameCode.Add(new PrefixCode("hh","306"));
            this.MDFirstNameCode.Add(new PrefixCode("hi","307"));
            this.MDFirstNameCode.Add(new PrefixCode("hj","308"));
            this.MDFirstNameCode.Add(new PrefixCode("hk","309"));
            this.MDFirstNameCode.Add(new PrefixCode("hl","310"));
            this.MDFirstNameCode.Add(new PrefixCode("hm","311"));
            this.MDFirstNameCode.Add(new PrefixCode("hn","312"));
            this.MDFirstNameCode.Add(new PrefixCode("ho","313"));
            this.MDFirstNameCode.Add(new PrefixCode("hp","314"));
            this.MDFirstNameCode.Add(new PrefixCode("hq","315"));
            this.MDFirstNameCode.Add(new PrefixCode("hr","316"));
            this.MDFirstNameCode.Add(new PrefixCode("hs","317"));
            this.MDFirstNameCode.Add(new PrefixCode("ht","318"));
            this.MDFirstNameCode.Add(new PrefixCode("hu","319"));
            this.MDFirstNameCode.Add(new PrefixCode("hv","320"));
            this.MDFirstNameCode.Add(new PrefixCode("hw","321"));
            this.MDFirstNameCode.Add(new PrefixCode("hx","322"));
            this.MDFirstNameCode.Add(new PrefixCode("hy","323"));
            this.MDFirstNameCode.Add(new PrefixCode("hz","324"));
            // Example: "Ian" takes "ia" (326). A prefix of two letters is within the three-letter
            // limit, so it is accepted even though it is shorter than the name.
            this.MDFirstNameCode.Add(new PrefixCode("i","325"));
            this.MDFirstNameCode.Add(new PrefixCode("ia","326"));
            this.MDFirstNameCode.Add(new PrefixCode("ib","327"));
            this.MDFirstNameCode.Add(new PrefixCode("ic","328"));
            this.MDFirstNameCode.Add(new PrefixCode("id","329"));
            this.MDFirstNameCode.Add(new PrefixCode("ie","330"));
            this.MDFirstNameCode.Add(new PrefixCode("if","331"));
            this.MDFirstNameCode.Add(new PrefixCode("ig","332"));
            this.MDFirstNameCode.Add(new PrefixCode("ih","333"));
            this.MDFirstNameCode.Add(new PrefixCode("ii","334"));
            this.MDFirstNameCode.Add(new PrefixCode("ij","335"));
            this.MDFirstNameCode.Add(new PrefixCode("ik","336"));
            this.MDFirstNameCode.Add(new PrefixCode("il","337"));
            this.MDFirstNameCode.Add(new PrefixCode("im","338"));
            this.MDFirstNameCode.Add(new PrefixCode("in","339"));
            this.MDFirstNameCode.Add(new PrefixCode("io","340"));
            this.MDFirstNameCode.Add(new PrefixCode("ip","341"));
            this.MDFirstNameCode.Add(new PrefixCode("iq","342"));
            this.MDFirstNameCode.Add(new PrefixCode("ir","343"));
            this.MDFirstNameCode.Add(new PrefixCode("is","344"));
            this.MDFirstNameCode.Add(new PrefixCode("it","345"));
            this.MDFirstNameCode.Add(new PrefixCode("iu","346"));
            this.MDFirstNameCode.Add(new PrefixCode("iv","347"));
            this.MDFirstNameCode.Add(new PrefixCode("iw","348"));
            this.MDFirstNameCode.Add(new PrefixCode("ix","349"));
            this.MDFirstNameCode.Add(new PrefixCode("iy","350"));
            this.MDFirstNameCode.Add(new PrefixCode("iz","351"));
            // The "j" block has three-letter rows under "ja", "je" and "jo", and full-name rows
            // for "james", "john" and "joseph". Names outside those branches, such as "Julia",
            // stop at "ju" (454).
            this.MDFirstNameCode.Add(new PrefixCode("j","352"));
            this.MDFirstNameCode.Add(new PrefixCode("ja","353"));
            this.MDFirstNameCode.Add(new PrefixCode("jaa","354"));
            this.MDFirstNameCode.Add(new PrefixCode("jab","355"));
            this.MDFirstNameCode.Add(new PrefixCode("jac","356"));
            this.MDFirstNameCode.Add(new PrefixCode("jad","357"));
            this.MDFirstNameCode.Add(new PrefixCode("jae","358"));
            this.MDFirstNameCode.Add(new PrefixCode("jaf","359"));
            this.MDFirstNameCode.Add(new PrefixCode("jag","360"));
            this.MDFirstNameCode.Add(new PrefixCode("jah","361"));
            this.MDFirstNameCode.Add(new PrefixCode("jai","362"));
            this.MDFirstNameCode.Add(new PrefixCode("jaj","363"));
            this.MDFirstNameCode.Add(new PrefixCode("jak","364"));
            this.MDFirstNameCode.Add(new PrefixCode("jal","365"));
            this.MDFirstNameCode.Add(new PrefixCode("jam","366"));
            // "James" matches this row and gets 367. "Jamie" and "Jameson" both take "jam" (366).
            // With no middle name, their next letters, "i" and "e", give 009 and 005.
            this.MDFirstNameCode.Add(new PrefixCode("james","367"));
            this.MDFirstNameCode.Add(new PrefixCode("jan","368"));
            this.MDFirstNameCode.Add(new PrefixCode("jao","369"));
            this.MDFirstNameCode.Add(new PrefixCode("jap","370"));
            this.MDFirstNameCode.Add(new PrefixCode("jaq","371"));
            this.MDFirstNameCode.Add(new PrefixCode("jar","372"));
            this.MDFirstNameCode.Add(new PrefixCode("jas","373"));
            this.MDFirstNameCode.Add(new PrefixCode("jat","374"));
            this.MDFirstNameCode.Add(new PrefixCode("jau","375"));
            this.MDFirstNameCode.Add(new PrefixCode("jav","376"));
            this.MDFirstNameCode.Add(new PrefixCode("jaw","377"));
            this.MDFirstNameCode.Add(new PrefixCode("jax","378"));
            this.MDFirstNameCode.Add(new PrefixCode("jay","379"));
            this.MDFirstNameCode.Add(new PrefixCode("jaz","380"));
            this.MDFirstNameCode.Add(new PrefixCode("jb","381"));
            this.MDFirstNameCode.Add(new PrefixCode("jc","382"));
            this.MDFirstNameCode.Add(new PrefixCode("jd","383"));
            this.MDFirstNameCode.Add(new PrefixCode("je","384"));
            // Examples: "Jean" takes "jea" (385), and "Jennifer" takes "jen" (398). Both have a
            // matching three-letter row under "je".
            this.MDFirstNameCode.Add(new PrefixCode("jea","385"));
            this.MDFirstNameCode.Add(new PrefixCode("jeb","386"));
            this.MDFirstNameCode.Add(new PrefixCode("jec","387"));
            this.MDFirstNameCode.Add(new PrefixCode("jed","388"));
            this.MDFirstNameCode.Add(new PrefixCode("jee","389"));
            this.MDFirstNameCode.Add(new PrefixCode("jef","390"));
            this.MDFirstNameCode.Add(new PrefixCode("jeg","391"));
            this.MDFirstNameCode.Add(new PrefixCode("jeh","392"));
            this.MDFirstNameCode.Add(new PrefixCode("jei","393"));
            this.MDFirstNameCode.Add(new PrefixCode("jej","394"));
            this.MDFirstNameCode.Add(new PrefixCode("jek","395"));
            this.MDFirstNameCode.Add(new PrefixCode("jel","396"));
            this.MDFirstNameCode.Add(new PrefixCode("jem","397"));
            this.MDFirstNameCode.Add(new PrefixCode("jen","398"));
            this.MDFirstNameCode.Add(new PrefixCode("jeo","399"));
            this.MDFirstNameCode.Add(new PrefixCode("jep","400"));
            this.MDFirstNameCode.Add(new PrefixCode("jeq","401"));
            this.MDFirstNameCode.Add(new PrefixCode("jer","402"));
            this.MDFirstNameCode.Add(new PrefixCode("jes","403"));
            this.MDFirstNameCode.Add(new PrefixCode("jet","404"));
            this.MDFirstNameCode.Add(new PrefixCode("jeu","405"));
            this.MDFirstNameCode.Add(new PrefixCode("jev","406"));
            this.MDFirstNameCode.Add(new PrefixCode("jew","407"));
            this.MDFirstNameCode.Add(new PrefixCode("jex","408"));
            this.MDFirstNameCode.Add(new PrefixCode("jey","409"));
            this.MDFirstNameCode.Add(new PrefixCode("jez","410"));
            this.MDFirstNameCode.Add(new PrefixCode("jf","411"));
            this.MDFirstNameCode.Add(new PrefixCode("jg","412"));
            this.MDFirstNameCode.Add(new PrefixCode("jh","413"));
            this.MDFirstNameCode.Add(new PrefixCode("ji","414"));
            this.MDFirstNameCode.Add(new PrefixCode("jj","415"));
            this.MDFirstNameCode.Add(new PrefixCode("jk","416"));
            this.MDFirstNameCode.Add(new PrefixCode("jl","417"));
            this.MDFirstNameCode.Add(new PrefixCode("jm","418"));
            this.MDFirstNameCode.Add(new PrefixCode("jn","419"));
            this.MDFirstNameCode.Add(new PrefixCode("jo","420"));
            this.MDFirstNameCode.Add(new PrefixCode("joa","421"));
            this.MDFirstNameCode.Add(new PrefixCode("job","422"));
            this.MDFirstNameCode.Add(new PrefixCode("joc","423"));
            this.MDFirstNameCode.Add(new PrefixCode("jod","424"));
            this.MDFirstNameCode.Add(new PrefixCode("joe","425"));
            this.MDFirstNameCode.Add(new PrefixCode("jof","426"));
            this.MDFirstNameCode.Add(new PrefixCode("jog","427"));
            this.MDFirstNameCode.Add(new PrefixCode("joh","428"));
            // "John" matches this row and gets 429, and 000 as the middle code when no middle name
            // is given. "Johann" does not start with "john", so it takes "joh" (428). With no
            // middle name, its next letter "a" gives 001.
            this.MDFirstNameCode.Add(new PrefixCode("john","429"));
            this.MDFirstNameCode.Add(new PrefixCode("joi","430"));
            this.MDFirstNameCode.Add(new PrefixCode("joj","431"));
            this.MDFirstNameCode.Add(new PrefixCode("jok","432"));
            this.MDFirstNameCode.Add(new PrefixCode("jol","433"));
            this.MDFirstNameCode.Add(new PrefixCode("jom","434"));
            this.MDFirstNameCode.Add(new PrefixCode("jon","435"));
            this.MDFirstNameCode.Add(new PrefixCode("joo","436"));
            this.MDFirstNameCode.Add(new PrefixCode("jop","437"));
            this.MDFirstNameCode.Add(new PrefixCode("joq","438"));
            this.MDFirstNameCode.Add(new PrefixCode("jor","439"));
            this.MDFirstNameCode.Add(new PrefixCode("jos","440"));
            // "Joseph" matches this row and gets 441. "Josephine" skips it, because 6 is not 9,
            // and takes "jos" (440). With no middle name, its next letter "e" gives 005.
            this.MDFirstNameCode.Add(new PrefixCode("joseph","441"));
            this.MDFirstNameCode.Add(new PrefixCode("jot","442"));
            this.MDFirstNameCode.Add(new PrefixCode("jou","443"));
            this.MDFirstNameCode.Add(new PrefixCode("jov","444"));
            this.MDFirstNameCode.Add(new PrefixCode("jow","445"));
            this.MDFirstNameCode.Add(new PrefixCode("jox","446"));
            this.MDFirstNameCode.Add(new PrefixCode("joy","447"));
            this.MDFirstNameCode.Add(new PrefixCode("joz","448"));
            this.MDFirstNameCode.Add(new PrefixCode("jp","449"));
            this.MDFirstNameCode.Add(new PrefixCode("jq","450"));
            this.MDFirstNameCode.Add(new PrefixCode("jr","451"));
            this.MDFirstNameCode.Add(new PrefixCode("js","452"));
            this.MDFirstNameCode.Add(new PrefixCode("jt","453"));
            this.MDFirstNameCode.Add(new PrefixCode("ju","454"));
            this.MDFirstNameCode.Add(new PrefixCode("jv","455"));
            this.MDFirstNameCode.Add(new PrefixCode("jw","456"));
            this.MDFirstNameCode.Add(new PrefixCode("jx","457"));
            this.MDFirstNameCode.Add(new PrefixCode("jy","458"));
            this.MDFirstNameCode.Add(new PrefixCode("jz","459"));
            // Example: "Karen" takes "ka" (461). With no middle name, the next letter "r" gives
            // 018.
            this.MDFirstNameCode.Add(new PrefixCode("k","460"));
            this.MDFirstNameCode.Add(new PrefixCode("ka","461"));
            this.MDFirstNameCode.Add(new PrefixCode("kb","462"));
            this.MDFirstNameCode.Add(new PrefixCode("kc","463"));
            this.MDFirstNameCode.Add(new PrefixCode("kd","464"));
            this.MDFirstNameCode.Add(new PrefixCode("ke","465"));
            this.MDFirstNameCode.Add(new PrefixCode("kf","466"));
            this.MDFirstNameCode.Add(new PrefixCode("kg","467"));
            this.MDFirstNameCode.Add(new PrefixCode("kh","468"));
            this.MDFirstNameCode.Add(new PrefixCode("ki","469"));
            this.MDFirstNameCode.Add(new PrefixCode("kj","470"));
            this.MDFirstNameCode.Add(new PrefixCode("kk","471"));
            this.MDFirstNameCode.Add(new PrefixCode("kl","472"));
            this.MDFirstNameCode.Add(new PrefixCode("km","473"));
            this.MDFirstNameCode.Add(new PrefixCode("kn","474"));
            this.MDFirstNameCode.Add(new PrefixCode("ko","475"));
            this.MDFirstNameCode.Add(new PrefixCode("kp","476"));
            this.MDFirstNameCode.Add(new PrefixCode("kq","477"));
            this.MDFirstNameCode.Add(new PrefixCode("kr","478"));
            this.MDFirstNameCode.Add(new PrefixCode("ks","479"));
            this.MDFirstNameCode.Add(new PrefixCode("kt","480"));
            this.MDFirstNameCode.Add(new PrefixCode("ku","481"));
            this.MDFirstNameCode.Add(new PrefixCode("kv","482"));
            this.MDFirstNameCode.Add(new PrefixCode("kw","483"));
            this.MDFirstNameCode.Add(new PrefixCode("kx","484"));
            this.MDFirstNameCode.Add(new PrefixCode("ky","485"));
            this.MDFirstNameCode.Add(new PrefixCode("kz","486"));
            // Example: "Laura" takes "la" (488). The "l" block has three-letter rows only under
            // "le" and "lo".
            this.MDFirstNameCode.Add(new PrefixCode("l","487"));
            this.MDFirstNameCode.Add(new PrefixCode("la","488"));
            this.MDFirstNameCode.Add(new PrefixCode("lb","489"));
            this.MDFirstNameCode.Add(new PrefixCode("lc","490"));
            this.MDFirstNameCode.Add(new PrefixCode("ld","491"));
            this.MDFirstNameCode.Add(new PrefixCode("le","492"));
            // Examples: "Leo" takes "leo" (507), with 000 as the middle code when there is no
            // middle name. "Leonard" also takes "leo" (507). With no middle name, its next letter
            // "n" gives 014.
            this.MDFirstNameCode.Add(new PrefixCode("lea","493"));
            this.MDFirstNameCode.Add(new PrefixCode("leb","494"));
            this.MDFirstNameCode.Add(new PrefixCode("lec","495"));
            this.MDFirstNameCode.Add(new PrefixCode("led","496"));
            this.MDFirstNameCode.Add(new PrefixCode("lee","497"));
            this.MDFirstNameCode.Add(new PrefixCode("lef","498"));
            this.MDFirstNameCode.Add(new PrefixCode("leg","499"));
            this.MDFirstNameCode.Add(new PrefixCode("leh","500"));
            this.MDFirstNameCode.Add(new PrefixCode("lei","501"));
            this.MDFirstNameCode.Add(new PrefixCode("lej","502"));
            this.MDFirstNameCode.Add(new PrefixCode("lek","503"));
            this.MDFirstNameCode.Add(new PrefixCode("lel","504"));
            this.MDFirstNameCode.Add(new PrefixCode("lem","505"));
            this.MDFirstNameCode.Add(new PrefixCode("len","506"));
            this.MDFirstNameCode.Add(new PrefixCode("leo","507"));
            this.MDFirstNameCode.Add(new PrefixCode("lep","508"));
            this.MDFirstNameCode.Add(new PrefixCode("leq","509"));
            this.MDFirstNameCode.Add(new PrefixCode("ler","510"));
            this.MDFirstNameCode.Add(new PrefixCode("les","511"));
            this.MDFirstNameCode.Add(new PrefixCode("let","512"));
            this.MDFirstNameCode.Add(new PrefixCode("leu","513"));
            this.MDFirstNameCode.Add(new PrefixCode("lev","514"));
            this.MDFirstNameCode.Add(new PrefixCode("lew","515"));
            this.MDFirstNameCode.Add(new PrefixCode("lex","516"));
            this.MDFirstNameCode.Add(new PrefixCode("ley","517"));
            this.MDFirstNameCode.Add(new PrefixCode("lez","518"));
            this.MDFirstNameCode.Add(new PrefixCode("lf","519"));
            this.MDFirstNameCode.Add(new PrefixCode("lg","520"));
            this.MDFirstNameCode.Add(new PrefixCode("lh","521"));
            this.MDFirstNameCode.Add(new PrefixCode("li","522"));
            this.MDFirstNameCode.Add(new PrefixCode("lj","523"));
            this.MDFirstNameCode.Add(new PrefixCode("lk","524"));
            this.MDFirstNameCode.Add(new PrefixCode("ll","525"));
            this.MDFirstNameCode.Add(new PrefixCode("lm","526"));
            this.MDFirstNameCode.Add(new PrefixCode("ln","527"));
            this.MDFirstNameCode.Add(new PrefixCode("lo","528"));
            // Example: "Louise" takes "lou" (549), and with no middle name its next letter "i"
            // gives 009.
            this.MDFirstNameCode.Add(new PrefixCode("loa","529"));
            this.MDFirstNameCode.Add(new PrefixCode("lob","530"));
            this.MDFirstNameCode.Add(new PrefixCode("loc","531"));
            this.MDFirstNameCode.Add(new PrefixCode("lod","532"));
            this.MDFirstNameCode.Add(new PrefixCode("loe","533"));
            this.MDFirstNameCode.Add(new PrefixCode("lof","534"));
            this.MDFirstNameCode.Add(new PrefixCode("log","535"));
            this.MDFirstNameCode.Add(new PrefixCode("loh","536"));
            this.MDFirstNameCode.Add(new PrefixCode("loi","537"));
            this.MDFirstNameCode.Add(new PrefixCode("loj","538"));
            this.MDFirstNameCode.Add(new PrefixCode("lok","539"));
            this.MDFirstNameCode.Add(new PrefixCode("lol","540"));
            this.MDFirstNameCode.Add(new PrefixCode("lom","541"));
            this.MDFirstNameCode.Add(new PrefixCode("lon","542"));
            this.MDFirstNameCode.Add(new PrefixCode("loo","543"));
            this.MDFirstNameCode.Add(new PrefixCode("lop","544"));
            this.MDFirstNameCode.Add(new PrefixCode("loq","545"));
            this.MDFirstNameCode.Add(new PrefixCode("lor","546"));
            this.MDFirstNameCode.Add(new PrefixCode("los","547"));
            this.MDFirstNameCode.Add(new PrefixCode("lot","548"));
            this.MDFirstNameCode.Add(new PrefixCode("lou","549"));
            this.MDFirstNameCode.Add(new PrefixCode("lov","550"));
            this.MDFirstNameCode.Add(new PrefixCode("low","551"));
            this.MDFirstNameCode.Add(new PrefixCode("lox","552"));
            this.MDFirstNameCode.Add(new PrefixCode("loy","553"));
            this.MDFirstNameCode.Add(new PrefixCode("loz","554"));
            this.MDFirstNameCode.Add(new PrefixCode("lp","555"));
            this.MDFirstNameCode.Add(new PrefixCode("lq","556"));
            this.MDFirstNameCode.Add(new PrefixCode("lr","557"));
            this.MDFirstNameCode.Add(new PrefixCode("ls","558"));
            this.MDFirstNameCode.Add(new PrefixCode("lt","559"));
            this.MDFirstNameCode.Add(new PrefixCode("lu","560"));
            this.MDFirstNameCode.Add(new PrefixCode("lv","561"));
            this.MDFirstNameCode.Add(new PrefixCode("lw","562"));
            this.MDFirstNameCode.Add(new PrefixCode("lx","563"));
            this.MDFirstNameCode.Add(new PrefixCode("ly","564"));
            this.MDFirstNameCode.Add(new PrefixCode("lz","565"));
            this.MDFirstNameCode.Add(new PrefixCode("m","566"));
            this.MDFirstNameCode.Add(new PrefixCode("ma","567"));
            this.MDFirstNameCode.Add(new PrefixCode("maa","568"));
            this.MDFirstNameCode.Add(new PrefixCode("mab","569"));
            this.MDFirstNameCode.Add(new PrefixCode("mac","570"));
            this.MDFirstNameCode.Add(new PrefixCode("mad","571"));
            this.MDFirstNameCode.Add(new PrefixCode("mae","572"));
            this.MDFirstNameCode.Add(new PrefixCode("maf","573"));
            this.MDFirstNameCode.Add(new PrefixCode("mag","574"));
            this.MDFirstNameCode.Add(new PrefixCode("mah","575"));
            this.MDFirstNameCode.Add(new PrefixCode("mai","576"));
            this.MDFirstNameCode.Add(new PrefixCode("maj","577"));
            this.MDFirstNameCode.Add(new PrefixCode("mak","578"));
            this.MDFirstNameCode.Add(new PrefixCode("mal","579"));
            this.MDFirstNameCode.Add(new PrefixCode("mam","580"));
            this.MDFirstNameCode.Add(new PrefixCode("man","581"));
            this.MDFirstNameCode.Add(new PrefixCode("mao","582"));
            this.MDFirstNameCode.Add(new PrefixCode("map","583"));
            this.MDFirstNameCode.Add(new PrefixCode("maq","584"));
            this.MDFirstNameCode.Add(new PrefixCode("mar","585"));
            // "Margaret" matches this row and gets 586. "Margo" takes "mar" (585), like any other
            // "mar" name that has no exact row.
            this.MDFirstNameCode.Add(new PrefixCode("margaret","586"));
            // "Mary" matches this row and gets 587. "Maryann" skips it, because 4 is not 7, and
            // takes "mar" (585). With no middle name, its next letter "y" gives 025.
            this.MDFirstNameCode.Add(new PrefixCode("mary","587"));
            this.MDFirstNameCode.Add(new PrefixCode("mas","588"));
            this.MDFirstNameCode.Add(new PrefixCode("mat","589"));
            this.MDFirstNameCode.Add(new PrefixCode("mau","590"));
            this.MDFirstNameCode.Add(new PrefixCode("mav","591"));
            this.MDFirstNameCode.Add(new PrefixCode("maw","592"));
            this.MDFirstNameCode.Add(new PrefixCode("max","593"));
            this.MDFirstNameCode.Add(new PrefixCode("may","594"));
            this.MDFirstNameCode.Add(new PrefixCode("maz","595"));
            this.MDFirstNameCode.Add(new PrefixCode("mb","596"));
            this.MDFirstNameCode.Add(new PrefixCode("mc","597"));
            this.MDFirstNameCode.Add(new PrefixCode("md","598"));
            this.MDFirstNameCode.Add(new PrefixCode("me","599"));
            this.MDFirstNameCode.Add(new PrefixCode("mf","600"));
            this.MDFirstNameCode.Add(new PrefixCode("mg","601"));
            this.MDFirstNameCode.Add(new PrefixCode("mh","602"));
            this.MDFirstNameCode.Add(new PrefixCode("mi","603"));
            this.MDFirstNameCode.Add(new PrefixCode("mj","604"));
            this.MDFirstNameCode.Add(new PrefixCode("mk","605"));
            this.MDFirstNameCode.Add(new PrefixCode("ml","606"));
            this.MDFirstNameCode.Add(new PrefixCode("mm","607"));
            this.MDFirstNameCode.Add(new PrefixCode("mn","608"));
            this.MDFirstNameCode.Add(new PrefixCode("mo","609"));
            this.MDFirstNameCode.Add(new PrefixCode("mp","610"));
            this.MDFirstNameCode.Add(new PrefixCode("mq","611"));
            this.MDFirstNameCode.Add(new PrefixCode("mr","612"));
            this.MDFirstNameCode.Add(new PrefixCode("ms","613"));
            this.MDFirstNameCode.Add(new PrefixCode("mt","614"));
            this.MDFirstNameCode.Add(new PrefixCode("mu","615"));
            this.MDFirstNameCode.Add(new PrefixCode("mv","616"));
            this.MDFirstNameCode.Add(new PrefixCode("mw","617"));
            this.MDFirstNameCode.Add(new PrefixCode("mx","618"));
            this.MDFirstNameCode.Add(new PrefixCode("my","619"));
            this.MDFirstNameCode.Add(new PrefixCode("mz","620"));
            // Example: "Nancy" takes "na" (622). With no middle name, the next letter "n" gives
            // 014.
            this.MDFirstNameCode.Add(new PrefixCode("n","621"));
            this.MDFirstNameCode.Add(new PrefixCode("na","622"));
            this.MDFirstNameCode.Add(new PrefixCode("nb","623"));
            this.MDFirstNameCode.Add(new PrefixCode("nc","624"));
            this.MDFirstNameCode.Add(new PrefixCode("nd","625"));
            this.MDFirstNameCode.Add(new PrefixCode("ne","626"));
            this.MDFirstNameCode.Add(new PrefixCode("nf","627"));
            this.MDFirstNameCode.Add(new PrefixCode("ng","628"));
            this.MDFirstNameCode.Add(new PrefixCode("nh","629"));
            this.MDFirstNameCode.Add(new PrefixCode("ni","630"));
            this.MDFirstNameCode.Add(new PrefixCode("nj","631"));
            this.MDFirstNameCode.Add(new PrefixCode("nk","632"));
            this.MDFirstNameCode.Add(new PrefixCode("nl","633"));
            this.MDFirstNameCode.Add(new PrefixCode("nm","634"));
            this.MDFirstNameCode.Add(new PrefixCode("nn","635"));
            this.MDFirstNameCode.Add(new PrefixCode("no","636"));
            this.MDFirstNameCode.Add(new PrefixCode("np","637"));
            this.MDFirstNameCode.Add(new PrefixCode("nq","638"));
            this.MDFirstNameCode.Add(new PrefixCode("nr","639"));
            this.MDFirstNameCode.Add(new PrefixCode("ns","640"));
            this.MDFirstNameCode.Add(new PrefixCode("nt","641"));
            this.MDFirstNameCode.Add(new PrefixCode("nu","642"));
            this.MDFirstNameCode.Add(new PrefixCode("nv","643"));
            this.MDFirstNameCode.Add(new PrefixCode("nw","644"));
            this.MDFirstNameCode.Add(new PrefixCode("nx","645"));
            this.MDFirstNameCode.Add(new PrefixCode("ny","646"));
            this.MDFirstNameCode.Add(new PrefixCode("nz","647"));
            // Example: "Oscar" takes "os" (667). With no middle name, the next letter "c" gives
            // 003.
            this.MDFirstNameCode.Add(new PrefixCode("o","648"));
            this.MDFirstNameCode.Add(new PrefixCode("oa","649"));
            this.MDFirstNameCode.Add(new PrefixCode("ob","650"));
            this.MDFirstNameCode.Add(new PrefixCode("oc","651"));
            this.MDFirstNameCode.Add(new PrefixCode("od","652"));
            this.MDFirstNameCode.Add(new PrefixCode("oe","653"));
            this.MDFirstNameCode.Add(new PrefixCode("of","654"));
            this.MDFirstNameCode.Add(new PrefixCode("og","655"));
            this.MDFirstNameCode.Add(new PrefixCode("oh","656"));
            this.MDFirstNameCode.Add(new PrefixCode("oi","657"));
            this.MDFirstNameCode.Add(new PrefixCode("oj","658"));
            this.MDFirstNameCode.Add(new PrefixCode("ok","659"));
            this.MDFirstNameCode.Add(new PrefixCode("ol","660"));
            this.MDFirstNameCode.Add(new PrefixCode("om","661"));
            this.MDFirstNameCode.Add(new PrefixCode("on","662"));
            this.MDFirstNameCode.Add(new PrefixCode("oo","663"));
            this.MDFirstNameCode.Add(new PrefixCode("op","664"));
            this.MDFirstNameCode.Add(new PrefixCode("oq","665"));
            this.MDFirstNameCode.Add(new PrefixCode("or","666"));
            this.MDFirstNameCode.Add(new PrefixCode("os","667"));
            this.MDFirstNameCode.Add(new PrefixCode("ot","668"));
            this.MDFirstNameCode.Add(new PrefixCode("ou","669"));
            this.MDFirstNameCode.Add(new PrefixCode("ov","670"));
            this.MDFirstNameCode.Add(new PrefixCode("ow","671"));
            this.MDFirstNameCode.Add(new PrefixCode("ox","672"));
            this.MDFirstNameCode.Add(new PrefixCode("oy","673"));
            this.MDFirstNameCode.Add(new PrefixCode("oz","674"));
            // Example: "Paul" takes "pa" (676). With no middle name, the next letter "u" gives
            // 021.
            this.MDFirstNameCode.Add(new PrefixCode("p","675"));
            this.MDFirstNameCode.Add(new PrefixCode("pa","676"));
            this.MDFirstNameCode.Add(new PrefixCode("pb","677"));
            this.MDFirstNameCode.Add(new PrefixCode("pc","678"));
            this.MDFirstNameCode.Add(new PrefixCode("pd","679"));
            this.MDFirstNameCode.Add(new PrefixCode("pe","680"));
            this.MDFirstNameCode.Add(new PrefixCode("pf","681"));
            this.MDFirstNameCode.Add(new PrefixCode("pg","682"));
            this.MDFirstNameCode.Add(new PrefixCode("ph","683"));
            this.MDFirstNameCode.Add(new PrefixCode("pi","684"));
            this.MDFirstNameCode.Add(new PrefixCode("pj","685"));
            this.MDFirstNameCode.Add(new PrefixCode("pk","686"));
            this.MDFirstNameCode.Add(new PrefixCode("pl","687"));
            this.MDFirstNameCode.Add(new PrefixCode("pm","688"));
            this.MDFirstNameCode.Add(new PrefixCode("pn","689"));
            this.MDFirstNameCode.Add(new PrefixCode("po","690"));
            this.MDFirstNameCode.Add(new PrefixCode("pp","691"));
            this.MDFirstNameCode.Add(new PrefixCode("pq","692"));
            this.MDFirstNameCode.Add(new PrefixCode("pr","693"));
            this.MDFirstNameCode.Add(new PrefixCode("ps","694"));
            this.MDFirstNameCode.Add(new PrefixCode("pt","695"));
            this.MDFirstNameCode.Add(new PrefixCode("pu","696"));
            this.MDFirstNameCode.Add(new PrefixCode("pv","697"));
            this.MDFirstNameCode.Add(new PrefixCode("pw","698"));
            this.MDFirstNameCode.Add(new PrefixCode("px","699"));
            this.MDFirstNameCode.Add(new PrefixCode("py","700"));
            this.MDFirstNameCode.Add(new PrefixCode("pz","701"));
            // Example: "Quinn" takes "qu" (723). With no middle name, the next letter "i" gives
            // 009.
            this.MDFirstNameCode.Add(new PrefixCode("q","702"));
            this.MDFirstNameCode.Add(new PrefixCode("qa","703"));
            this.MDFirstNameCode.Add(new PrefixCode("qb","704"));
            this.MDFirstNameCode.Add(new PrefixCode("qc","705"));
            this.MDFirstNameCode.Add(new PrefixCode("qd","706"));
            this.MDFirstNameCode.Add(new PrefixCode("qe","707"));
            this.MDFirstNameCode.Add(new PrefixCode("qf","708"));
            this.MDFirstNameCode.Add(new PrefixCode("qg","709"));
            this.MDFirstNameCode.Add(new PrefixCode("qh","710"));
            this.MDFirstNameCode.Add(new PrefixCode("qi","711"));
            this.MDFirstNameCode.Add(new PrefixCode("qj","712"));
            this.MDFirstNameCode.Add(new PrefixCode("qk","713"));
            this.MDFirstNameCode.Add(new PrefixCode("ql","714"));
            this.MDFirstNameCode.Add(new PrefixCode("qm","715"));
            this.MDFirstNameCode.Add(new PrefixCode("qn","716"));
            this.MDFirstNameCode.Add(new PrefixCode("qo","717"));
            this.MDFirstNameCode.Add(new PrefixCode("qp","718"));
            this.MDFirstNameCode.Add(new PrefixCode("qq","719"));
            this.MDFirstNameCode.Add(new PrefixCode("qr","720"));
            this.MDFirstNameCode.Add(new PrefixCode("qs","721"));
            this.MDFirstNameCode.Add(new PrefixCode("qt","722"));
            this.MDFirstNameCode.Add(new PrefixCode("qu","723"));
            this.MDFirstNameCode.Add(new PrefixCode("qv","724"));
            this.MDFirstNameCode.Add(new PrefixCode("qw","725"));
            this.MDFirstNameCode.Add(new PrefixCode("qx","726"));
            this.MDFirstNameCode.Add(new PrefixCode("qy","727"));
            this.MDFirstNameCode.Add(new PrefixCode("qz","728"));
            // Example: "Richard" takes "ri" (738). This branch has no longer rows, so every "ri"
            // name shares that code.
            this.MDFirstNameCode.Add(new PrefixCode("r","729"));
            this.MDFirstNameCode.Add(new PrefixCode("ra","730"));
            this.MDFirstNameCode.Add(new PrefixCode("rb","731"));
            this.MDFirstNameCode.Add(new PrefixCode("rc","732"));
            this.MDFirstNameCode.Add(new PrefixCode("rd","733"));
            this.MDFirstNameCode.Add(new PrefixCode("re","734"));
            this.MDFirstNameCode.Add(new PrefixCode("rf","735"));
            this.MDFirstNameCode.Add(new PrefixCode("rg","736"));
            this.MDFirstNameCode.Add(new PrefixCode("rh","737"));
            this.MDFirstNameCode.Add(new PrefixCode("ri","738"));
            this.MDFirstNameCode.Add(new PrefixCode("rj","739"));
            this.MDFirstNameCode.Add(new PrefixCode("rk","740"));
            this.MDFirstNameCode.Add(new PrefixCode("rl","741"));
            this.MDFirstNameCode.Add(new PrefixCode("rm","742"));
            this.MDFirstNameCode.Add(new PrefixCode("rn","743"));
            this.MDFirstNameCode.Add(new PrefixCode("ro","744"));
            // "Robert" matches this row and gets 745. "Roberta" skips it, because 6 is not 7, and
            // takes "ro" (744). With no middle name, its next letter "b" gives 002.
            this.MDFirstNameCode.Add(new PrefixCode("robert","745"));
            this.MDFirstNameCode.Add(new PrefixCode("rp","746"));
            this.MDFirstNameCode.Add(new PrefixCode("rq","747"));
            this.MDFirstNameCode.Add(new PrefixCode("rr","748"));
            this.MDFirstNameCode.Add(new PrefixCode("rs","749"));
            this.MDFirstNameCode.Add(new PrefixCode("rt","750"));
            this.MDFirstNameCode.Add(new PrefixCode("ru","751"));
            this.MDFirstNameCode.Add(new PrefixCode("rv","752"));
            this.MDFirstNameCode.Add(new PrefixCode("rw","753"));
            this.MDFirstNameCode.Add(new PrefixCode("rx","754"));
            this.MDFirstNameCode.Add(new PrefixCode("ry","755"));
            this.MDFirstNameCode.Add(new PrefixCode("rz","756"));
            // Example: "Sarah" takes "sa" (758), and "Steven" takes "st" (777).
            this.MDFirstNameCode.Add(new PrefixCode("s","757"));
            this.MDFirstNameCode.Add(new PrefixCode("sa","758"));
            this.MDFirstNameCode.Add(new PrefixCode("sb","759"));
            this.MDFirstNameCode.Add(new PrefixCode("sc","760"));
            this.MDFirstNameCode.Add(new PrefixCode("sd","761"));
            this.MDFirstNameCode.Add(new PrefixCode("se","762"));
            this.MDFirstNameCode.Add(new PrefixCode("sf","763"));
            this.MDFirstNameCode.Add(new PrefixCode("sg","764"));
            this.MDFirstNameCode.Add(new PrefixCode("sh","765"));
            this.MDFirstNameCode.Add(new PrefixCode("si","766"));
            this.MDFirstNameCode.Add(new PrefixCode("sj","767"));
            this.MDFirstNameCode.Add(new PrefixCode("sk","768"));
            this.MDFirstNameCode.Add(new PrefixCode("sl","769"));
            this.MDFirstNameCode.Add(new PrefixCode("sm","770"));
            this.MDFirstNameCode.Add(new PrefixCode("sn","771"));
            this.MDFirstNameCode.Add(new PrefixCode("so","772"));
            this.MDFirstNameCode.Add(new PrefixCode("sp","773"));
            this.MDFirstNameCode.Add(new PrefixCode("sq","774"));
            this.MDFirstNameCode.Add(new PrefixCode("sr","775"));
            this.MDFirstNameCode.Add(new PrefixCode("ss","776"));
            this.MDFirstNameCode.Add(new PrefixCode("st","777"));
            this.MDFirstNameCode.Add(new PrefixCode("su","778"));
            this.MDFirstNameCode.Add(new PrefixCode("sv","779"));
            this.MDFirstNameCode.Add(new PrefixCode("sw","780"));
            this.MDFirstNameCode.Add(new PrefixCode("sx","781"));
            this.MDFirstNameCode.Add(new PrefixCode("sy","782"));
            this.MDFirstNameCode.Add(new PrefixCode("sz","783"));
            // Example: "Thomas" takes "th" (792). With no middle name, the next letter "o" gives
            // 015.
            this.MDFirstNameCode.Add(new PrefixCode("t","784"));
            this.MDFirstNameCode.Add(new PrefixCode("ta","785"));
            this.MDFirstNameCode.Add(new PrefixCode("tb","786"));
            this.MDFirstNameCode.Add(new PrefixCode("tc","787"));
            this.MDFirstNameCode.Add(new PrefixCode("td","788"));
            this.MDFirstNameCode.Add(new PrefixCode("te","789"));
            this.MDFirstNameCode.Add(new PrefixCode("tf","790"));
            this.MDFirstNameCode.Add(new PrefixCode("tg","791"));
            this.MDFirstNameCode.Add(new PrefixCode("th","792"));
            this.MDFirstNameCode.Add(new PrefixCode("ti","793"));
            this.MDFirstNameCode.Add(new PrefixCode("tj","794"));
            this.MDFirstNameCode.Add(new PrefixCode("tk","795"));
            this.MDFirstNameCode.Add(new PrefixCode("tl","796"));
            this.MDFirstNameCode.Add(new PrefixCode("tm","797"));
            this.MDFirstNameCode.Add(new PrefixCode("tn","798"));
            this.MDFirstNameCode.Add(new PrefixCode("to","799"));
            this.MDFirstNameCode.Add(new PrefixCode("tp","800"));
            this.MDFirstNameCode.Add(new PrefixCode("tq","801"));
            this.MDFirstNameCode.Add(new PrefixCode("tr","802"));
            this.MDFirstNameCode.Add(new PrefixCode("ts","803"));
            this.MDFirstNameCode.Add(new PrefixCode("tt","804"));
            this.MDFirstNameCode.Add(new PrefixCode("tu","805"));
            this.MDFirstNameCode.Add(new PrefixCode("tv","806"));
            this.MDFirstNameCode.Add(new PrefixCode("tw","807"));
            this.MDFirstNameCode.Add(new PrefixCode("tx","808"));
            this.MDFirstNameCode.Add(new PrefixCode("ty","809"));
            this.MDFirstNameCode.Add(new PrefixCode("tz","810"));
            // Example: "Ursula" takes "ur" (829). With no middle name, the next letter "s" gives
            // 019.
            this.MDFirstNameCode.Add(new PrefixCode("u","811"));
            this.MDFirstNameCode.Add(new PrefixCode("ua","812"));
            this.MDFirstNameCode.Add(new PrefixCode("ub","813"));
            this.MDFirstNameCode.Add(new PrefixCode("uc","814"));
            this.MDFirstNameCode.Add(new PrefixCode("ud","815"));
            this.MDFirstNameCode.Add(new PrefixCode("ue","816"));
            this.MDFirstNameCode.Add(new PrefixCode("uf","817"));
            this.MDFirstNameCode.Add(new PrefixCode("ug","818"));
            this.MDFirstNameCode.Add(new PrefixCode("uh","819"));
            this.MDFirstNameCode.Add(new PrefixCode("ui","820"));
            this.MDFirstNameCode.Add(new PrefixCode("uj","821"));
            this.MDFirstNameCode.Add(new PrefixCode("uk","822"));
            this.MDFirstNameCode.Add(new PrefixCode("ul","823"));
            this.MDFirstNameCode.Add(new PrefixCode("um","824"));
            this.MDFirstNameCode.Add(new PrefixCode("un","825"));
            this.MDFirstNameCode.Add(new PrefixCode("uo","826"));
            this.MDFirstNameCode.Add(new PrefixCode("up","827"));
            this.MDFirstNameCode.Add(new PrefixCode("uq","828"));
            this.MDFirstNameCode.Add(new PrefixCode("ur","829"));
            this.MDFirstNameCode.Add(new PrefixCode("us","830"));
            this.MDFirstNameCode.Add(new PrefixCode("ut","831"));
            this.MDFirstNameCode.Add(new PrefixCode("uu","832"));
            this.MDFirstNameCode.Add(new PrefixCode("uv","833"));
            this.MDFirstNameCode.Add(new PrefixCode("uw","834"));
            this.MDFirstNameCode.Add(new PrefixCode("ux","835"));
            this.MDFirstNameCode.Add(new PrefixCode("uy","836"));
            this.MDFirstNameCode.Add(new PrefixCode("uz","837"));
            // Example: "Victor" takes "vi" (847). With no middle name, the next letter "c" gives
            // 003.
            this.MDFirstNameCode.Add(new PrefixCode("v","838"));
            this.MDFirstNameCode.Add(new PrefixCode("va","839"));
            this.MDFirstNameCode.Add(new PrefixCode("vb","840"));
            this.MDFirstNameCode.Add(new PrefixCode("vc","841"));
            this.MDFirstNameCode.Add(new PrefixCode("vd","842"));
            this.MDFirstNameCode.Add(new PrefixCode("ve","843"));
            this.MDFirstNameCode.Add(new PrefixCode("vf","844"));
            this.MDFirstNameCode.Add(new PrefixCode("vg","845"));
            this.MDFirstNameCode.Add(new PrefixCode("vh","846"));
            this.MDFirstNameCode.Add(new PrefixCode("vi","847"));
            this.MDFirstNameCode.Add(new PrefixCode("vj","848"));
            this.MDFirstNameCode.Add(new PrefixCode("vk","849"));
            this.MDFirstNameCode.Add(new PrefixCode("vl","850"));
            this.MDFirstNameCode.Add(new PrefixCode("vm","851"));
            this.MDFirstNameCode.Add(new PrefixCode("vn","852"));
            this.MDFirstNameCode.Add(new PrefixCode("vo","853"));
            this.MDFirstNameCode.Add(new PrefixCode("vp","854"));
            this.MDFirstNameCode.Add(new PrefixCode("vq","855"));
            this.MDFirstNameCode.Add(new PrefixCode("vr","856"));
            this.MDFirstNameCode.Add(new PrefixCode("vs","857"));
            this.MDFirstNameCode.Add(new PrefixCode("vt","858"));
            this.MDFirstNameCode.Add(new PrefixCode("vu","859"));
            this.MDFirstNameCode.Add(new PrefixCode("vv","860"));
            this.MDFirstNameCode.Add(new PrefixCode("vw","861"));
            this.MDFirstNameCode.Add(new PrefixCode("vx","862"));
            this.MDFirstNameCode.Add(new PrefixCode("vy","863"));
            this.MDFirstNameCode.Add(new PrefixCode("vz","864"));
            this.MDFirstNameCode.Add(new PrefixCode("w","865"));
            this.MDFirstNameCode.Add(new PrefixCode("wa","866"));
            this.MDFirstNameCode.Add(new PrefixCode("wb","867"));
            this.MDFirstNameCode.Add(new PrefixCode("wc","868"));
            this.MDFirstNameCode.Add(new PrefixCode("wd","869"));
            this.MDFirstNameCode.Add(new PrefixCode("we","870"));
            this.MDFirstNameCode.Add(new PrefixCode("wf","871"));
            this.MDFirstNameCode.Add(new PrefixCode("wg","872"));
            this.MDFirstNameCode.Add(new PrefixCode("wh","873"));
            this.MDFirstNameCode.Add(new PrefixCode("wi","874"));
            // The "wi" branch has three-letter rows. "Wilma" takes "wil" (886), and "Winston"
            // takes "win" (889).
            this.MDFirstNameCode.Add(new PrefixCode("wia","875"));
            this.MDFirstNameCode.Add(new PrefixCode("wib","876"));
            this.MDFirstNameCode.Add(new PrefixCode("wic","877"));
            this.MDFirstNameCode.Add(new PrefixCode("wid","878"));
            this.MDFirstNameCode.Add(new PrefixCode("wie","879"));
            this.MDFirstNameCode.Add(new PrefixCode("wif","880"));
            this.MDFirstNameCode.Add(new PrefixCode("wig","881"));
            this.MDFirstNameCode.Add(new PrefixCode("wih","882"));
            this.MDFirstNameCode.Add(new PrefixCode("wii","883"));
            this.MDFirstNameCode.Add(new PrefixCode("wij","884"));
            this.MDFirstNameCode.Add(new PrefixCode("wik","885"));
            this.MDFirstNameCode.Add(new PrefixCode("wil","886"));
            // "William" matches this row and gets 887. "Williams" skips it, because 7 is not 8,
            // and takes "wil" (886). With no middle name, its next letter "l" gives 012.
            this.MDFirstNameCode.Add(new PrefixCode("william","887"));
            this.MDFirstNameCode.Add(new PrefixCode("wim","888"));
            this.MDFirstNameCode.Add(new PrefixCode("win","889"));
            this.MDFirstNameCode.Add(new PrefixCode("wio","890"));
            this.MDFirstNameCode.Add(new PrefixCode("wip","891"));
            this.MDFirstNameCode.Add(new PrefixCode("wiq","892"));
            this.MDFirstNameCode.Add(new PrefixCode("wir","893"));
            this.MDFirstNameCode.Add(new PrefixCode("wis","894"));
            this.MDFirstNameCode.Add(new PrefixCode("wit","895"));
            this.MDFirstNameCode.Add(new PrefixCode("wiu","896"));
            this.MDFirstNameCode.Add(new PrefixCode("wiv","897"));
            this.MDFirstNameCode.Add(new PrefixCode("wiw","898"));
            this.MDFirstNameCode.Add(new PrefixCode("wix","899"));
            this.MDFirstNameCode.Add(new PrefixCode("wiy","900"));
            this.MDFirstNameCode.Add(new PrefixCode("wiz","901"));
            this.MDFirstNameCode.Add(new PrefixCode("wj","902"));
            this.MDFirstNameCode.Add(new PrefixCode("wk","903"));
            this.MDFirstNameCode.Add(new PrefixCode("wl","904"));
            this.MDFirstNameCode.Add(new PrefixCode("wm","905"));
            this.MDFirstNameCode.Add(new PrefixCode("wn","906"));
            this.MDFirstNameCode.Add(new PrefixCode("wo","907"));
            this.MDFirstNameCode.Add(new PrefixCode("wp","908"));
            this.MDFirstNameCode.Add(new PrefixCode("wq","909"));
            this.MDFirstNameCode.Add(new PrefixCode("wr","910"));
            this.MDFirstNameCode.Add(new PrefixCode("ws","911"));
            this.MDFirstNameCode.Add(new PrefixCode("wt","912"));
            this.MDFirstNameCode.Add(new PrefixCode("wu","913"));
            this.MDFirstNameCode.Add(new PrefixCode("wv","914"));
            this.MDFirstNameCode.Add(new PrefixCode("ww","915"));
            this.MDFirstNameCode.Add(new PrefixCode("wx","916"));
            this.MDFirstNameCode.Add(new PrefixCode("wy","917"));
            this.MDFirstNameCode.Add(new PrefixCode("wz","918"));
            // Example: "Xavier" takes "xa" (920). With no middle name, the next letter "v" gives
            // 022.
            this.MDFirstNameCode.Add(new PrefixCode("x","919"));
            this.MDFirstNameCode.Add(new PrefixCode("xa","920"));
            this.MDFirstNameCode.Add(new PrefixCode("xb","921"));
            this.MDFirstNameCode.Add(new PrefixCode("xc","922"));
            this.MDFirstNameCode.Add(new PrefixCode("xd","923"));
            this.MDFirstNameCode.Add(new PrefixCode("xe","924"));
            this.MDFirstNameCode.Add(new PrefixCode("xf","925"));
            this.MDFirstNameCode.Add(new PrefixCode("xg","926"));
            this.MDFirstNameCode.Add(new PrefixCode("xh","927"));
            this.MDFirstNameCode.Add(new PrefixCode("xi","928"));
            this.MDFirstNameCode.Add(new PrefixCode("xj","929"));
            this.MDFirstNameCode.Add(new PrefixCode("xk","930"));
            this.MDFirstNameCode.Add(new PrefixCode("xl","931"));
            this.MDFirstNameCode.Add(new PrefixCode("xm","932"));
            this.MDFirstNameCode.Add(new PrefixCode("xn","933"));
            this.MDFirstNameCode.Add(new PrefixCode("xo","934"));
            this.MDFirstNameCode.Add(new PrefixCode("xp","935"));
            this.MDFirstNameCode.Add(new PrefixCode("xq","936"));
            this.MDFirstNameCode.Add(new PrefixCode("xr","937"));
            this.MDFirstNameCode.Add(new PrefixCode("xs","938"));
            this.MDFirstNameCode.Add(new PrefixCode("xt","939"));
            this.MDFirstNameCode.Add(new PrefixCode("xu","940"));
            this.MDFirstNameCode.Add(new PrefixCode("xv","941"));
            this.MDFirstNameCode.Add(new PrefixCode("xw","942"));
            this.MDFirstNameCode.Add(new PrefixCode("xx","943"));
            this.MDFirstNameCode.Add(new PrefixCode("xy","944"));
            this.MDFirstNameCode.Add(new PrefixCode("xz","945"));
            // Example: "Yvonne" takes "yv" (968). With no middle name, the next letter "o" gives
            // 015.
            this.MDFirstNameCode.Add(new PrefixCode("y","946"));
            this.MDFirstNameCode.Add(new PrefixCode("ya","947"));
            this.MDFirstNameCode.Add(new PrefixCode("yb","948"));
            this.MDFirstNameCode.Add(new PrefixCode("yc","949"));
            this.MDFirstNameCode.Add(new PrefixCode("yd","950"));
            this.MDFirstNameCode.Add(new PrefixCode("ye","951"));
            this.MDFirstNameCode.Add(new PrefixCode("yf","952"));
            this.MDFirstNameCode.Add(new PrefixCode("yg","953"));
            this.MDFirstNameCode.Add(new PrefixCode("yh","954"));
            this.MDFirstNameCode.Add(new PrefixCode("yi","955"));
            this.MDFirstNameCode.Add(new PrefixCode("yj","956"));
            this.MDFirstNameCode.Add(new PrefixCode("yk","957"));
            this.MDFirstNameCode.Add(new PrefixCode("yl","958"));
            this.MDFirstNameCode.Add(new PrefixCode("ym","959"));
            this.MDFirstNameCode.Add(new PrefixCode("yn","960"));
            this.MDFirstNameCode.Add(new PrefixCode("yo","961"));
            this.MDFirstNameCode.Add(new PrefixCode("yp","962"));
            this.MDFirstNameCode.Add(new PrefixCode("yq","963"));
            this.MDFirstNameCode.Add(new PrefixCode("yr","964"));
            this.MDFirstNameCode.Add(new PrefixCode("ys","965"));
            this.MDFirstNameCode.Add(new PrefixCode("yt","966"));
            this.MDFirstNameCode.Add(new PrefixCode("yu","967"));
            this.MDFirstNameCode.Add(new PrefixCode("yv","968"));
            this.MDFirstNameCode.Add(new PrefixCode("yw","969"));
            this.MDFirstNameCode.Add(new PrefixCode("yx","970"));
            this.MDFirstNameCode.Add(new PrefixCode("yy","971"));
            this.MDFirstNameCode.Add(new PrefixCode("yz","972"));
            // Example: "Zoe" takes "zo" (988). With no middle name, the next letter "e" gives 005.
            this.MDFirstNameCode.Add(new PrefixCode("z","973"));
            this.MDFirstNameCode.Add(new PrefixCode("za","974"));
            this.MDFirstNameCode.Add(new PrefixCode("zb","975"));
            this.MDFirstNameCode.Add(new PrefixCode("zc","976"));
            this.MDFirstNameCode.Add(new PrefixCode("zd","977"));
            this.MDFirstNameCode.Add(new PrefixCode("ze","978"));
            this.MDFirstNameCode.Add(new PrefixCode("zf","979"));
            this.MDFirstNameCode.Add(new PrefixCode("zg","980"));
            this.MDFirstNameCode.Add(new PrefixCode("zh","981"));
            this.MDFirstNameCode.Add(new PrefixCode("zi","982"));
            this.MDFirstNameCode.Add(new PrefixCode("zj","983"));
            this.MDFirstNameCode.Add(new PrefixCode("zk","984"));
            this.MDFirstNameCode.Add(new PrefixCode("zl","985"));
            this.MDFirstNameCode.Add(new PrefixCode("zm","986"));
            this.MDFirstNameCode.Add(new PrefixCode("zn","987"));
            this.MDFirstNameCode.Add(new PrefixCode("zo","988"));
            this.MDFirstNameCode.Add(new PrefixCode("zp","989"));
            this.MDFirstNameCode.Add(new PrefixCode("zq","990"));
            this.MDFirstNameCode.Add(new PrefixCode("zr","991"));
            this.MDFirstNameCode.Add(new PrefixCode("zs","992"));
            this.MDFirstNameCode.Add(new PrefixCode("zt","993"));
            this.MDFirstNameCode.Add(new PrefixCode("zu","994"));
            this.MDFirstNameCode.Add(new PrefixCode("zv","995"));
            this.MDFirstNameCode.Add(new PrefixCode("zw","996"));
            this.MDFirstNameCode.Add(new PrefixCode("zx","997"));
            this.MDFirstNameCode.Add(new PrefixCode("zy","998"));
            // The last row has the highest code. A name code therefore never exceeds 999 and
            // always fills exactly one three-digit group.
            this.MDFirstNameCode.Add(new PrefixCode("zz","999"));
        }

        /// <summary>
        /// Table for a single letter after the matched first-name prefix, used only when there is
        /// no middle name. One entry per letter, 001 to 026. A letter is unique here, so Find
        /// returns the only match. This range stays below the 027 that begins the first-name table.
        /// </summary>
        void SetupMidNameCode() {
            // Codes rise by one in alphabetical order, from 001 for "a" to 026 for "z".
            this.MDMidNameCode = new List<PrefixCode>();
            // Only the one character after the matched first-name prefix is ever searched for
            // here. FindPrefixCode tests whether that character starts with the row's prefix, so
            // each letter matches exactly its own row, whatever its case.
            this.MDMidNameCode.Add(new PrefixCode("a","001"));
            this.MDMidNameCode.Add(new PrefixCode("b","002"));
            this.MDMidNameCode.Add(new PrefixCode("c","003"));
            this.MDMidNameCode.Add(new PrefixCode("d","004"));
            this.MDMidNameCode.Add(new PrefixCode("e","005"));
            this.MDMidNameCode.Add(new PrefixCode("f","006"));
            this.MDMidNameCode.Add(new PrefixCode("g","007"));
            this.MDMidNameCode.Add(new PrefixCode("h","008"));
            this.MDMidNameCode.Add(new PrefixCode("i","009"));
            this.MDMidNameCode.Add(new PrefixCode("j","010"));
            this.MDMidNameCode.Add(new PrefixCode("k","011"));
            this.MDMidNameCode.Add(new PrefixCode("l","012"));
            this.MDMidNameCode.Add(new PrefixCode("m","013"));
            // Example: "Leonard" with no middle name matches "leo", and the next character "n"
            // lands on this row, giving 014.
            this.MDMidNameCode.Add(new PrefixCode("n","014"));
            this.MDMidNameCode.Add(new PrefixCode("o","015"));
            this.MDMidNameCode.Add(new PrefixCode("p","016"));
            this.MDMidNameCode.Add(new PrefixCode("q","017"));
            this.MDMidNameCode.Add(new PrefixCode("r","018"));
            this.MDMidNameCode.Add(new PrefixCode("s","019"));
            this.MDMidNameCode.Add(new PrefixCode("t","020"));
            this.MDMidNameCode.Add(new PrefixCode("u","021"));
            this.MDMidNameCode.Add(new PrefixCode("v","022"));
            this.MDMidNameCode.Add(new PrefixCode("w","023"));
            this.MDMidNameCode.Add(new PrefixCode("x","024"));
            // Example: "Maryann" with no middle name matches "mar", and the next character "y"
            // lands on this row, giving 025.
            this.MDMidNameCode.Add(new PrefixCode("y","025"));
            // Any character that is not one of the letters a to z, such as a digit, matches none
            // of these rows. EncodeMidName then returns null, and GetDriversLicense returns an
            // empty string.
            this.MDMidNameCode.Add(new PrefixCode("z","026"));
        }
        /// <summary>
        /// Birth month and day to three-digit code, one entry per calendar day including February
        /// 29. Each pair appears once, so Find returns the only match.
        /// </summary>
        void SetupDOBMonthCode() {
            // Rows are added month by month and day by day, 366 in all. The codes rise with the
            // date, from 002 on January 1 to 998 on December 31.
            this.MDDOBMonthCode = new List<DOBMonthCode>();
            // Because the codes rise with the date, the tolerance of 9 in IsValidDriversLicense
            // accepts tails from nearby days only. The first January codes, 002, 007, 010 and 012,
            // step by 2 to 5 from day to day.
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,1,"002"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,2,"007"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,3,"010"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,4,"012"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,5,"017"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,6,"020"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,7,"022"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,8,"025"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,9,"027"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,10,"030"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,11,"032"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,12,"035"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,13,"037"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,14,"040"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,15,"042"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,16,"045"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,17,"047"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,18,"050"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,19,"052"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,20,"055"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,21,"057"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,22,"060"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,23,"062"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,24,"065"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,25,"067"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,26,"070"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,27,"072"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,28,"075"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,29,"077"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,30,"080"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(1,31,"082"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,1,"086"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,2,"088"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,3,"091"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,4,"093"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,5,"096"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,6,"098"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,7,"101"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,8,"103"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,9,"106"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,10,"108"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,11,"111"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,12,"113"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,13,"116"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,14,"118"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,15,"121"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,16,"123"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,17,"126"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,18,"128"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,19,"131"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,20,"133"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,21,"136"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,22,"138"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,23,"141"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,24,"143"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,25,"146"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,26,"148"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,27,"151"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,28,"153"));
            // February 29 has its own row, so a leap-day birth date gets 156 rather than failing
            // the lookup.
            this.MDDOBMonthCode.Add(new DOBMonthCode(2,29,"156"));
            // Example: March 15, further down, gives 197, the code used in the full example in
            // GetDriversLicense.
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,1,"159"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,2,"162"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,3,"164"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,4,"167"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,5,"169"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,6,"172"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,7,"174"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,8,"177"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,9,"182"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,10,"184"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,11,"187"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,12,"189"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,13,"192"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,14,"194"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,15,"197"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,16,"199"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,17,"202"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,18,"204"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,19,"207"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,20,"227"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,21,"229"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,22,"232"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,23,"234"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,24,"237"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,25,"239"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,26,"242"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,27,"244"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,28,"247"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,29,"249"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,30,"252"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(3,31,"254"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,1,"258"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,2,"260"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,3,"263"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,4,"265"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,5,"268"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,6,"270"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,7,"273"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,8,"275"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,9,"278"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,10,"280"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,11,"283"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,12,"285"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,13,"288"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,14,"290"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,15,"293"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,16,"295"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,17,"298"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,18,"300"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,19,"303"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,20,"305"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,21,"308"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,22,"310"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,23,"313"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,24,"315"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,25,"318"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,26,"320"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,27,"323"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,28,"325"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,29,"328"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(4,30,"330"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,1,"334"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,2,"336"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,3,"339"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,4,"341"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,5,"344"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,6,"346"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,7,"349"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,8,"351"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,9,"354"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,10,"356"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,11,"359"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,12,"361"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,13,"364"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,14,"366"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,15,"369"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,16,"371"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,17,"374"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,18,"376"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,19,"379"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,20,"381"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,21,"384"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,22,"386"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,23,"389"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,24,"391"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,25,"394"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,26,"396"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,27,"399"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,28,"401"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,29,"404"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,30,"406"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(5,31,"409"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,1,"412"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,2,"415"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,3,"417"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,4,"420"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,5,"422"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,6,"425"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,7,"427"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,8,"430"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,9,"432"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,10,"435"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,11,"437"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,12,"440"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,13,"442"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,14,"445"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,15,"447"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,16,"450"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,17,"452"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,18,"467"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,19,"470"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,20,"472"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,21,"475"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,22,"477"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,23,"480"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,24,"482"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,25,"497"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,26,"500"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,27,"502"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,28,"505"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,29,"507"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(6,30,"517"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,1,"521"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,2,"523"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,3,"526"));
            // Example: a birth date of July 4 gives 528, so with the tolerance a tail of 519 to
            // 537 is accepted.
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,4,"528"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,5,"534"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,6,"537"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,7,"539"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,8,"542"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,9,"544"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,10,"547"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,11,"549"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,12,"552"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,13,"554"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,14,"557"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,15,"559"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,16,"562"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,17,"564"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,18,"567"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,19,"569"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,20,"572"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,21,"574"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,22,"577"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,23,"579"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,24,"582"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,25,"584"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,26,"587"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,27,"589"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,28,"592"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,29,"594"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,30,"597"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(7,31,"599"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,1,"603"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,2,"605"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,3,"608"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,4,"610"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,5,"613"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,6,"615"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,7,"618"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,8,"620"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,9,"623"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,10,"625"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,11,"628"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,12,"630"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,13,"633"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,14,"635"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,15,"638"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,16,"640"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,17,"643"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,18,"645"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,19,"648"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,20,"650"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,21,"653"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,22,"655"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,23,"658"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,24,"660"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,25,"663"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,26,"665"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,27,"668"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,28,"670"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,29,"673"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,30,"675"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(8,31,"678"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,1,"681"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,2,"684"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,3,"686"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,4,"689"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,5,"691"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,6,"694"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,7,"696"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,8,"699"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,9,"701"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,10,"704"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,11,"706"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,12,"709"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,13,"711"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,14,"714"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,15,"716"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,16,"719"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,17,"721"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,18,"724"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,19,"726"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,20,"729"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,21,"731"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,22,"734"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,23,"736"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,24,"739"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,25,"741"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,26,"744"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,27,"746"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,28,"749"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,29,"751"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(9,30,"754"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,1,"757"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,2,"760"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,3,"762"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,4,"765"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,5,"767"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,6,"770"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,7,"772"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,8,"775"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,9,"777"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,10,"780"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,11,"782"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,12,"785"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,13,"787"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,14,"790"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,15,"792"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,16,"797"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,17,"800"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,18,"802"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,19,"807"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,20,"810"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,21,"812"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,22,"815"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,23,"817"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,24,"820"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,25,"822"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,26,"825"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,27,"827"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,28,"830"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,29,"832"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,30,"835"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(10,31,"837"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,1,"841"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,2,"843"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,3,"846"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,4,"848"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,5,"851"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,6,"853"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,7,"856"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,8,"858"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,9,"861"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,10,"863"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,11,"866"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,12,"868"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,13,"871"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,14,"873"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,15,"876"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,16,"878"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,17,"881"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,18,"883"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,19,"886"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,20,"888"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,21,"891"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,22,"893"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,23,"896"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,24,"898"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,25,"901"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,26,"903"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,27,"906"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,28,"908"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,29,"911"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(11,30,"913"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,1,"917"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,2,"919"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,3,"922"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,4,"924"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,5,"927"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,6,"929"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,7,"932"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,8,"934"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,9,"937"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,10,"939"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,11,"942"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,12,"944"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,13,"947"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,14,"949"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,15,"952"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,16,"954"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,17,"957"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,18,"959"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,19,"962"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,20,"964"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,21,"967"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,22,"969"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,23,"972"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,24,"974"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,25,"977"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,26,"983"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,27,"985"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,28,"990"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,29,"993"));
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,30,"995"));
            // December 31 ends the table at 998. The codes do not wrap, so this tail is 996 away
            // from January 1's 002, and the two never pass the tolerance check against each other.
            this.MDDOBMonthCode.Add(new DOBMonthCode(12,31,"998"));
        }
    

        #region nested classes
        /// <summary>
        /// Immutable row of the birth-date table. The code stays a string so that values such as
        /// "002" keep their leading zeros in the output.
        /// </summary>
        public class DOBMonthCode {
            /// <summary>
            /// Month and Day are compared directly with DateTime.Month and DateTime.Day, so the
            /// rows use 1 to 12 for the month and 1 to 31 for the day.
            /// </summary>
            public int Month { get; private set; }
            public int Day { get; private set; }            
            public string Code { get; private set; }

            /// <summary>
            /// The setters are private, so a row cannot change after construction. The constructor
            /// assigns the arguments as given, without any range check.
            /// </summary>
            public DOBMonthCode(int _sMonth, int _sDay, string _sCode) {
                Month = _sMonth;
                Day = _sDay;                
                Code = _sCode;
            }
        }

        /// <summary>
        /// Immutable row of the name tables. Prefix is expected to be lower case; matching also
        /// lower-cases it. Code stays a string so that leading zeros are kept.
        /// </summary>
        public class PrefixCode {
            /// <summary>
            /// Matched as the start of the search value, so a longer prefix is more specific. The
            /// sort in FindBestNamePrefix orders candidates by its length.
            /// </summary>
            public string Prefix { get; private set; }
            public string Code { get; private set; }

            /// <summary>
            /// Neither argument is checked. The shown tables always pass a non-null lower-case
            /// prefix and a three-digit code.
            /// </summary>
            public PrefixCode(string sPrefix, string sCode) {
                Prefix = sPrefix;
                Code = sCode;
            }            
        } 
        #endregion      
    }
}
