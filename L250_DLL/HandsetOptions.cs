/*
 * Builds the byte block of handset options sent to the device, and gives the options a text dump
 * used for equality. ToByteArray writes the preamble, then a fixed run of settings whose offsets
 * are noted beside each write, then extra groups added one by one as preamble.layout reaches 12
 * through 22. Zero padding ends a layout-20 block and any block of layout 22 or above. ToString
 * walks the public properties by reflection, caching the list in _PropertyInfos, and Equals
 * compares two such dumps. The two paths are independent: the block follows the write order here,
 * while equality follows whatever public properties the type exposes.
 */
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Reflection;

namespace L250_DLL
{
    using SerDeviceComm;
    using PlusDeviceHandler;

    #region L250 HandSet Options

    public partial class Protocol
    {
        public partial class HandsetOptions
        {
            /// <summary>
            /// Serializes the handset options into the block sent to the device. Fields are
            /// positional, with no tags or lengths. Reordering, inserting, removing or retyping any
            /// field therefore moves every field after it. The fixed part is always written. The
            /// groups after it depend on preamble.layout, so the block gets longer as the layout
            /// number rises.
            /// </summary>
            public byte[] ToByteArray()
            {
                // The stream grows as needed, and ToArray at the end returns only the bytes
                // actually written, not the spare capacity.
                MemoryStream ms = new MemoryStream();
                // BinaryWriter picks the overload from each field's static type. bool and byte
                // take 1 byte, short and ushort take 2 bytes little-endian, and int and uint take
                // 4. The declared type of a field fixes its width in the block.
                BinaryWriter writer = new BinaryWriter( ms );

                {
                    // The preamble comes first. The offsets in the trailing comments count from
                    // its first byte and assume it is 21 bytes, so a longer preamble moves every
                    // following field.
                    writer.Write( preamble.ToByteArray() );                     //  currently 21 bytes         
                    // The offsets from warnLevel at 21 to maxRetestAttempts at 33 step by one for
                    // each write. By the offset comments, each of these thirteen values is one
                    // byte wide. Giving any of them a wider declared type moves maxLockouts and
                    // everything after it.
                    writer.Write( warnLevel );                                  //  			= 21
                    writer.Write( failLevel );                                  //  			= 22
                    writer.Write( failLevelRrt );                               //  			= 23
                    writer.Write( highBacLevel );                               //  			= 24
                    writer.Write( highBracEnabled );                            //  			= 25
                    writer.Write( lockoutViolationEnabled );                    //  			= 26
                    writer.Write( lockoutAfterRetestEnabled );                  //  			= 27
                    writer.Write( highBracLockoutEnabled );                     //  			= 28
                    writer.Write( countAbortsAsAttempts );                      //  			= 29
                    writer.Write( maxLockoutHighBacs );                         //  			= 30
                    writer.Write( maxAborts );                                  //  			= 31
                    writer.Write( maxStartupAttempts );                         //  			= 32
                    writer.Write( maxRetestAttempts );                          //  			= 33

                    // The offset comments place this at 35, two past maxRetestAttempts at 33, with
                    // nothing written between. If those offsets hold, maxRetestAttempts is a
                    // 2-byte value.
                    writer.Write( maxLockouts );                                //  			= 35
                    // maxTimedFails, maxTimedHighBracFail and maxVio take 36 to 38, one byte each
                    // by the offset comments. maxVio at 38 is the first entry of the per-event
                    // violation limits that continue below.
                    writer.Write( maxTimedFails );                              //  			= 36
                    writer.Write( maxTimedHighBracFails );                      //  			= 37
                    writer.Write( maxVio );                                     //  			= 38       

                    // These seventeen entries fill 39 to 55, one byte apart. With maxVio at 38
                    // they make eighteen limits. The event order here, from Fails through
                    // TimedHighBracFail, is repeated in the count-to-overall run at 56, the
                    // grace-period run at 96 and the alert list in the layout-18 group.
                    writer.Write( maxVioFails );                                //  			= 39
                    writer.Write( maxVio2ndAttempts );                          //  			= 40
                    writer.Write( maxVioStart );                                //  			= 41
                    writer.Write( maxVioStartRefused );                         //  			= 42
                    writer.Write( maxVioStartFailed );                          //  			= 43
                    writer.Write( maxVioRunningRetest );                        //  			= 44
                    writer.Write( maxVioRrtRefused );                           //  			= 45
                    writer.Write( maxVioRrtFailed );                            //  			= 46
                    writer.Write( maxVioRrtEngineOff );                         //  			= 47
                    writer.Write( maxVioHighBac );                              //  			= 48
                    writer.Write( maxVioLockout );                              //  			= 49
                    writer.Write( maxVioHandsetDisconnect );                    //  			= 50
                    writer.Write( maxVioRelayDisconnect );                      //  			= 51
                    writer.Write( maxVioCameraDisconnect );                     //  			= 52
                    writer.Write( maxVioArrivalTest );                          //  			= 53
                    writer.Write( maxVioTimedFail );                            //  			= 54
                    writer.Write( maxVioTimedHighBracFail );                    //  			= 55

                    // Seventeen one-byte entries from 56 to 72. They list the same events in the
                    // same sequence as maxVioFails to maxVioTimedHighBracFail above, but with no
                    // entry matching the plain maxVio. Inserting an event in one run and not the
                    // other shifts all later offsets differently in each run.
                    writer.Write( vioFailsCountToOverall );                     //  			= 56
                    writer.Write( vio2ndAttemptsCountToOverall );               //  			= 57
                    writer.Write( vioStartCountToOverall );                     //  			= 58
                    writer.Write( vioStartRefusedCountToOverall );              //  			= 59
                    writer.Write( vioStartFailedCountToOverall );               //  			= 60
                    writer.Write( vioRunningRetestCountToOverall );             //  			= 61
                    writer.Write( vioRrtRefusedCountToOverall );                //  			= 62
                    writer.Write( vioRrtFailedCountToOverall );                 //  			= 63
                    writer.Write( vioRrtEngineOffCountToOverall );              //  			= 64
                    writer.Write( vioHighBacCountToOverall );                   //  			= 65
                    writer.Write( vioLockoutCountToOverall );                   //  			= 66
                    writer.Write( vioHandsetDisconnectCountToOverall );         //  			= 67
                    writer.Write( vioRelayDisconnectCountToOverall );           //  			= 68
                    writer.Write( vioCameraDisconnectCountToOverall );          //  			= 69
                    writer.Write( vioArrivalTestCountToOverall );               //  			= 70
                    writer.Write( vioTimedFailCountToOverall );                 //  			= 71
                    writer.Write( vioTimedHighBracFailCountToOverall );         //  			= 72

                    // bankedLockoutMask takes only offset 73, so it is written as a single byte
                    // despite the mask name. A wider declared type would push
                    // displayStallProtectTime off 74.
                    writer.Write( bankedLockoutMask );                          //  			= 73

                    // Two one-byte settings at 74 and 75, between the mask and the horn and retest
                    // settings.
                    writer.Write( displayStallProtectTime );                    //  			= 74
                    writer.Write( clearRelayLog );                              //  			= 75

                    // Four one-byte entries at 76 to 79. The bit-packed flags byte then follows
                    // directly at 80.
                    writer.Write( hornPulsOnBracFail );                         //  			= 76
                    writer.Write( hornPulsOnBracFailDuration );                 //  			= 77
                    writer.Write( retestStopDrivingPrompt );                    //  			= 78
                    writer.Write( waitForLocationSeconds );                     //  			= 79

                    //  bit-packed flags byte
                    byte g = 0;
                    // Five flags share the byte at offset 80, and bits 5 to 7 are always 0.
                    // Example: accelerometerEnabled and startupWaitForPhoto set, the rest clear,
                    // gives 0x1 | 0x8 = 0x09.
                    g |= (byte)( ( accelerometerEnabled != false ) ? 0x1 : 0 );             //  bit 0
                    // Each flag has its own bit, so ORing them never lets one flag change
                    // another's bit, and the order of these lines does not change g.
                    g |= (byte)( ( displayViolationTimer ) ? 0x2 : 0 );                     //  bit 1
                    g |= (byte)( ( overrideActiveAfterLockout ) ? 0x4 : 0 );                //  bit 2
                    g |= (byte)( ( startupWaitForPhoto ) ? 0x8 : 0 );                       //  bit 3
                    g |= (byte)( ( safeDisconnectMenu ) ? 0x10 : 0 );                       //  bit 4

                    // g is declared byte, so this call picks the one-byte overload and the five
                    // flags occupy exactly offset 80.
                    writer.Write( g );                                                      //  			= 80

                    // These still take offsets 81 to 85 so that the grace-period group starts at
                    // 86. Dropping them would shift everything after.
                    writer.Write( unused1 );                                                //  = 81
                    writer.Write( unused2 );                                                //  = 82
                    writer.Write( unused3 );                                                //  = 83
                    writer.Write( unused4 );                                                //  = 84
                    writer.Write( unused5 );                                                //  = 85
                }

                {
                    // Each ToByteArray value below takes 2 bytes by the offset comments (86, 88,
                    // 90 and so on). Write(byte[]) copies the array as-is with no length prefix,
                    // so the returned array's length alone sets the width.
                    writer.Write( gracePeriodFailure.ToByteArray() );                     //  			= 86   
                    // Five 2-byte values at 86, 88, 90, 92 and 94 come before the per-event grace
                    // periods.
                    writer.Write( gracePeriodServiceDate.ToByteArray() );                   //  			= 88
                    writer.Write( gracePeriodEventLogFull.ToByteArray() );                  //  			= 90
                    writer.Write( maxAttemptsResetSetting.ToByteArray() );                  //  			= 92
                    writer.Write( highBacLockoutDateSetting.ToByteArray() );                //  			= 94

                    // Eighteen 2-byte grace periods from 96 to 130. The offset of the k-th one
                    // (Violation = 1) is 94 + 2k. Example: gracePeriodRrtFailed is the ninth, so
                    // 94 + 18 = 112, matching its comment. The order matches the maxVio run at 38
                    // to 55.
                    writer.Write( gracePeriodViolation.ToByteArray() );                    //  			= 96
                    writer.Write( gracePeriodFails.ToByteArray() );                        //  			= 98
                    writer.Write( gracePeriodViolation2ndAttempts.ToByteArray() );          //  			= 100
                    writer.Write( gracePeriodStart.ToByteArray() );                        //  			= 102
                    writer.Write( gracePeriodStartRefused.ToByteArray() );                  //  			= 104
                    writer.Write( gracePeriodStartFailed.ToByteArray() );                  //  			= 106
                    writer.Write( gracePeriodRunningRetest.ToByteArray() );                //  			= 108
                    writer.Write( gracePeriodRrtRefused.ToByteArray() );                    //  			= 110
                    writer.Write( gracePeriodRrtFailed.ToByteArray() );                    //  			= 112
                    writer.Write( gracePeriodRrtEngineOff.ToByteArray() );                 //  			= 114
                    writer.Write( gracePeriodHighBac.ToByteArray() );                      //  			= 116
                    writer.Write( gracePeriodLockout.ToByteArray() );                      //  			= 118
                    writer.Write( gracePeriodHandsetDisconnect.ToByteArray() );             //  			= 120
                    writer.Write( gracePeriodRelayDisconnect.ToByteArray() );              //  			= 122
                    writer.Write( gracePeriodCameraDisconnect.ToByteArray() );             //  			= 124
                    writer.Write( gracePeriodArrivalTest.ToByteArray() );                  //  			= 126
                    writer.Write( gracePeriodTimedFail.ToByteArray() );                    //  			= 128
                    writer.Write( gracePeriodTimedHighBracFail.ToByteArray() );             //  			= 130

                    // Four lockout periods and the service reminder, five 2-byte values from 132
                    // to 140, end just before the single byte at 142.
                    writer.Write( periodLockout1.ToByteArray() );                           //  			= 132
                    writer.Write( periodLockout2.ToByteArray() );                           //  			= 134
                    writer.Write( periodLockout3.ToByteArray() );                           //  			= 136
                    writer.Write( periodLockout4.ToByteArray() );                           //  			= 138
                    writer.Write( periodServiceReminder.ToByteArray() );                    //  			= 140
                    // One byte at 142 puts the next 2-byte time at the odd offset 143. The block
                    // has no alignment padding.
                    writer.Write( immobilizationEnabled );                                  //  			= 142
                    writer.Write( immobilizationEndTime.ToByteArray() );                    //  			= 143

                    // restrictedServiceSetting takes 145 and 146. restrictedEnabled is one byte at
                    // 147, which brings the following times back to even offsets from 148.
                    writer.Write( restrictedServiceSetting.ToByteArray() );                 //  			= 145
                    writer.Write( restrictedEnabled );                                      // 			   = 147
                    // Eight on times from 148 to 162 are followed by eight off times from 164 to
                    // 178. Slot k's on time is at 146 + 2k and its off time at 162 + 2k. Example:
                    // slot 3 gives 152 and 168, matching the comments.
                    writer.Write( restrictedOnTime1.ToByteArray() );                        //  			= 148
                    writer.Write( restrictedOnTime2.ToByteArray() );                        //  			= 150
                    writer.Write( restrictedOnTime3.ToByteArray() );                        //  			= 152
                    writer.Write( restrictedOnTime4.ToByteArray() );                        //  			= 154
                    writer.Write( restrictedOnTime5.ToByteArray() );                        //  			= 156
                    writer.Write( restrictedOnTime6.ToByteArray() );                        //  			= 158
                    writer.Write( restrictedOnTime7.ToByteArray() );                        //  			= 160
                    writer.Write( restrictedOnTime8.ToByteArray() );                        //  			= 162
                    writer.Write( restrictedOffTime1.ToByteArray() );                       //  			= 164
                    writer.Write( restrictedOffTime2.ToByteArray() );                       //  			= 166
                    writer.Write( restrictedOffTime3.ToByteArray() );                       //  			= 168
                    writer.Write( restrictedOffTime4.ToByteArray() );                       //  			= 170
                    writer.Write( restrictedOffTime5.ToByteArray() );                       //  			= 172
                    writer.Write( restrictedOffTime6.ToByteArray() );                       //  			= 174
                    writer.Write( restrictedOffTime7.ToByteArray() );                       //  			= 176
                    writer.Write( restrictedOffTime8.ToByteArray() );                       //  			= 178
                    // Fourteen one-byte day entries from 180 to 193: two sets of Sunday to
                    // Saturday, set 1 first. Day d (Sunday = 0) of set s sits at 180 + 7(s - 1) +
                    // d. Example: Wednesday of set 2 is 180 + 7 + 3 = 190.
                    writer.Write( restrictedDaysSun1 );                                     //  			= 180
                    writer.Write( restrictedDaysMon1 );                                     //  			= 181
                    writer.Write( restrictedDaysTue1 );                                     //  			= 182
                    writer.Write( restrictedDaysWed1 );                                     //  			= 183
                    writer.Write( restrictedDaysThu1 );                                     //  			= 184
                    writer.Write( restrictedDaysFri1 );                                     //  			= 185
                    writer.Write( restrictedDaysSat1 );                                     //  			= 186
                    writer.Write( restrictedDaysSun2 );                                     //  			= 187
                    writer.Write( restrictedDaysMon2 );                                     //  			= 188
                    writer.Write( restrictedDaysTue2 );                                     //  			= 189
                    writer.Write( restrictedDaysWed2 );                                     //  			= 190
                    writer.Write( restrictedDaysThu2 );                                     //  			= 191
                    writer.Write( restrictedDaysFri2 );                                     //  			= 192
                    writer.Write( restrictedDaysSat2 );                                     //  			= 193

                    // Three 2-byte warm-up times at 194, 196 and 198.
                    writer.Write( warmupTime1.ToByteArray() );                              //  			= 194
                    writer.Write( warmupTime2.ToByteArray() );                              //  			= 196
                    writer.Write( warmupTime3.ToByteArray() );                              //  			= 198

                    // Three one-byte sanction timings at 200 to 202. They leave the running-retest
                    // times that follow at odd offsets from 203.
                    writer.Write( rrtSanctionToneSec );                                     //  			= 200
                    writer.Write( rrtSanctionHornBlowsSec );                                //  			= 201
                    writer.Write( rrtSanctionHornViolationSec );                            //  			= 202

                    // Six 2-byte values from 203 to 213, a low and a high for each of the first,
                    // second and third running retest, low always before high.
                    writer.Write( firstRunningRetestLow.ToByteArray() );                    //  			= 203
                    writer.Write( firstRunningRetestHigh.ToByteArray() );                   //  			= 205
                    writer.Write( secondRunningRetestLow.ToByteArray() );                   //  			= 207
                    writer.Write( secondRunningRetestHigh.ToByteArray() );                  //  			= 209
                    writer.Write( thirdRunningRetestLow.ToByteArray() );                    //  			= 211
                    writer.Write( thirdRunningRetestHigh.ToByteArray() );                   //  			= 213

                    // An explicit (byte) cast keeps only the low 8 bits in the default unchecked
                    // context. A value above 255 would be sent modulo 256 without any error, for
                    // example 300 becomes 44.
                    writer.Write( (byte)humEnabled );                                       //  			= 215

                    // audioLevel has no cast, so it takes one byte at 216 only if its declared
                    // type is one byte wide. The three casts that follow, at 217 to 219, each
                    // force a single byte with the same wrap above 255 as humEnabled.
                    writer.Write( audioLevel );                                             //  			= 216
                    writer.Write( (byte)languageSelect );                                   //  			= 217

                    writer.Write( (byte)L250_dateFormat );                                  //  			= 218

                    writer.Write( (byte)L250_timeFormat );                                  //  			= 219

                    // timeZone is written uncast at 220. timeZoneMinutes is a separate value,
                    // written only from layout 21 onward.
                    writer.Write( timeZone );                                               //  			= 220

                    // Twenty one-byte entries run from 221 to 240 with no gaps, ending at
                    // targetTrackEnabled.
                    writer.Write( clearCameraLog );                                         //  			= 221 
                    writer.Write( postTestPhoto );                                          //  			= 222
                    writer.Write( recallToneRetest );                                       //  			= 223

                    writer.Write( runningRetestEnabled );                                   //  			= 224
                    writer.Write( hornEnabled );                                            //  			= 225

                    writer.Write( enableBreathTempAbort );                                  //  			= 226
                    writer.Write( bracFailEngineOffHornOff );                               //  			= 227
                    writer.Write( rrtImmobilizeWarning );                                   //  			= 228
                    writer.Write( repeatedRetest );                                         //  			= 229
                    writer.Write( dstEnabled );                                             //     		= 230
                    writer.Write( canOperateWithoutRelay );                                 //  			= 231
                    writer.Write( highCellTempAbort );                                      //  			= 232
                    writer.Write( logBreathTempData );                                      //  			= 233
                    writer.Write( fcBreathSignatureAbortEnable );                           //  			= 234
                    writer.Write( humOverrideBreathSignatureAbort );                        //  			= 235
                    writer.Write( oneValidBreathSignatureAcceptsSample );                   //  			= 236
                    writer.Write( bracFailHornEnable );                                     //  			= 237
                    writer.Write( rrtEngineOffViolation );                                  //  			= 238
                    writer.Write( targetDetectEnabled );                                    //  			= 239
                    writer.Write( targetTrackEnabled );                                     //  			= 240

                    // Three single bytes at 241 to 243, then bracDisplayType cast to one byte at
                    // 244.
                    writer.Write( dispPassBrac );                                           //  			= 241
                    writer.Write( dispWarnBrac );                                           //  			= 242
                    writer.Write( dispFailBrac );                                           //  			= 243
                    writer.Write( (byte)bracDisplayType );                                  //  			= 244

                    // Four one-byte start and retest settings at 245 to 248: the two enables
                    // first, then the two wait times.
                    writer.Write( vtcStartEnable );                                         //  			= 245
                    writer.Write( vtcRetestEnable );                                        //  			= 246

                    writer.Write( vtcStartWaitTime );                                       //  			= 247
                    writer.Write( vtcRetestWaitTime );                                      //  			= 248

                    // mabtWaitAbortsTimeSec and blowWaitSec take 249 and 250.
                    writer.Write( mabtWaitAbortsTimeSec );                                  //  			= 249
                    writer.Write( blowWaitSec );                                            //  			= 250
                    // This has no offset comment. By position it sits at 251, between blowWaitSec
                    // at 250 and stallProtectSec at 252.
                    writer.Write( startupWaitSec );

                    // stallProtectSec at 252 is consistent with startupWaitSec taking exactly the
                    // one byte at 251.
                    writer.Write( stallProtectSec );                                        //  			= 252

                    // Three start-sanction timings at 253 to 255, in the same order as the
                    // running-retest sanction trio at 200 to 202.
                    writer.Write( startSanctionToneSec );                                   //  			= 253
                    writer.Write( startSanctionHornBlowsSec );                              //  			= 254
                    writer.Write( startSanctionHornViolationSec );                          //  			= 255

                    // Two one-byte minute values at 256 and 257.
                    writer.Write( timedFailsMin );                                          //  			= 256
                    writer.Write( timedHighBracFailsMin );                                  //  			= 257

                    // Four one-byte wait and interval values from 258 to 261.
                    // minBreathSampleVolume then starts at 262.
                    writer.Write( initialFailWaitSec );                                     //  			= 258
                    writer.Write( retestFailWaitSec );                                      //    		= 259
                    writer.Write( abortIntervalSec );                                       //  			= 260
                    writer.Write( abortIntervalRunningSec );                                //  			= 261

                    // The next field is at 264, so this one takes 2 bytes if the offsets hold.
                    writer.Write( minBreathSampleVolume );                                  //  			= 262
                    // Two single bytes at 264 and 265. L250_runMethod is then cast to one byte at
                    // 266.
                    writer.Write( run12VoltAltLevel );                                      //  			= 264
                    writer.Write( minTachFreq );                                            //  			= 265

                    writer.Write( (byte)L250_runMethod );  //  			= 266

                    // The offsets 267 and 269 give each disconnect time 2 bytes, ending at 270
                    // before the serial numbers.
                    writer.Write( maxHandsetDisconnectTime );                               //  			= 267
                    writer.Write( maxCameraDisconnectTime );                                //  			= 269
                    // The offsets leave 271 to 276 for this value and 277 to 282 for
                    // cameraSerialNumberMate. Each must serialize to exactly 6 bytes, or
                    // lowPowerIdleMinutes no longer lands at 283.
                    writer.Write( relaySerialNumberMate );                                  //  			= 271
                    writer.Write( cameraSerialNumberMate );                                 //  			= 277

                    // lowPowerIdleMinutes is one byte at 283. The cast puts powerManagementEnabled
                    // at 284, and minMaintainVolt takes 285 and 286 since eventClearStart begins
                    // at 287.
                    writer.Write( lowPowerIdleMinutes );                                    //  			= 283
                    writer.Write( (byte)powerManagementEnabled );                           //  			= 284
                    writer.Write( minMaintainVolt );                                        //  			= 285

                    // Two 2-byte values at 287 and 289, each from its own ToByteArray, start
                    // before end.
                    writer.Write( eventClearStart.ToByteArray() );                          //  			= 287
                    writer.Write( eventClearEnd.ToByteArray() );                            //  			= 289

                    // Both are cast to one byte, at 291 and 292. Above 255 they wrap silently like
                    // the other casts.
                    writer.Write( (byte)overrideBypassSetting );                            //  = 291

                    writer.Write( (byte)L250_systemType );                                  //  = 292

                    // This takes 2 bytes by the next offset of 295. handsetDisconnectHornEnable is
                    // the last write of the fixed part, for any layout.
                    writer.Write( handsetDisconnectViolationHornTime );                     //  			= 293
                    writer.Write( handsetDisconnectHornEnable );                            //  			= 295
                }

                // Each group below exists only from its layout number onward and always follows
                // all earlier groups. A layout-N block holds every group up to N in this order.
                // New fields belong in a new group at the end under a higher layout number. Adding
                // a field to an existing group changes the block for every layout from that
                // group's number up.
                if ( preamble.layout >= 12 )
                {
                    // Every test below uses >=, so a layout under 12 gets only the preamble and
                    // the fixed part. Layout 12 adds just this one value.
                    writer.Write( rrtEngineOffHornOff );
                }

                if ( preamble.layout >= 13 )
                {
                    // Layout 13 adds two startup-only flags for the two kinds of timed fail, after
                    // the layout-12 value.
                    writer.Write( timedFailStartupOnly );
                    writer.Write( timedHighBracFailStartupOnly );
                }


                if ( preamble.layout >= 14 )
                {
                    // Layout 14 adds a horn setting and two engine-run voltage values, written in
                    // this order.
                    writer.Write( testRefusedEngineOffHornOff );
                    writer.Write( engineRunRiseVolt );
                    writer.Write( engineRunMaxVolt );
                }

                if ( preamble.layout >= 15 )
                {
                    // Layout 15 adds a single value after the layout-14 group.
                    writer.Write( runningRetestEngineOffGrace );
                }

                if ( preamble.layout >= 16 )
                {
                    // Layout 16 adds a single value.
                    writer.Write( noReattemptsUntilRetest );
                }

                if ( preamble.layout >= 17 )
                {
                    // From here on there are no offset comments. Each width in these groups comes
                    // only from the value's declared type and the overload it picks.
                    writer.Write( maxVtcStartupAttempts );
                    writer.Write( maxVtcRetestAttempts );
                    writer.Write( displayVtcAttemptsRemaining );

                    writer.Write( vehicleId );
                    writer.Write( jurisdictionId );
                }

                if ( preamble.layout >= 18 )
                {
                    // The four events added at layout 18 appear in four lists, in the order grace
                    // periods, count-to-overall, maximum violations, then alert flags. Within each
                    // list the order is ProgramTestFailed, ProgramTestRefused, RandomTestFailed,
                    // RandomTestRefused.
                    writer.Write( gracePeriodProgramTestFailed.ToByteArray() ); 
                    writer.Write( gracePeriodProgramTestRefused.ToByteArray() );
                    writer.Write( gracePeriodRandomTestFailed.ToByteArray() );
                    writer.Write( gracePeriodRandomTestRefused.ToByteArray() );
                                      
                    writer.Write( vioProgramTestFailedCountToOverall );                      
                    writer.Write( vioProgramTestRefusedCountToOverall );
                    writer.Write( vioRandomTestFailedCountToOverall );
                    writer.Write( vioRandomTestRefusedCountToOverall );
                    
                    writer.Write( maxVioProgramTestFailed );
                    writer.Write( maxVioProgramTestRefused );
                    writer.Write( maxVioRandomTestFailed );
                    writer.Write( maxVioRandomTestRefused );

                    // Twenty-two alert entries: the eighteen events in the same order as the
                    // grace-period run at 96, then the four events added in this group.
                    writer.Write( alertRecordedViolation );
                    writer.Write( alertRecordedFails );
                    writer.Write( alertRecordedViolation2ndAttempts );
                    writer.Write( alertRecordedStart );
                    writer.Write( alertRecordedStartRefused );
                    writer.Write( alertRecordedStartFailed );
                    writer.Write( alertRecordedRunningRetest );
                    writer.Write( alertRecordedRrtRefused );
                    writer.Write( alertRecordedRrtFailed );
                    writer.Write( alertRecordedRrtEngineOff );
                    writer.Write( alertRecordedHighBac );
                    writer.Write( alertRecordedLockout );
                    writer.Write( alertRecordedHandsetDisconnect );
                    writer.Write( alertRecordedRelayDisconnect );
                    writer.Write( alertRecordedCameraDisconnect );
                    writer.Write( alertRecordedArrivalTest );
                    writer.Write( alertRecordedTimedFail );
                    writer.Write( alertRecordedTimedHighBracFail );
                    writer.Write( alertRecordedProgramTestFailed );
                    writer.Write( alertRecordedProgramTestRefused );
                    writer.Write( alertRecordedRandomTestFailed );
                    writer.Write( alertRecordedRandomTestRefused );
                }

                if ( preamble.layout >= 19 )
                {
                    // Layout 19 adds a run of no-attempts settings first, then the VTC start and
                    // retest enables, then seven further settings.
                    writer.Write( countStartAbortAsAttempt );
                    writer.Write( noAttempts );
                    writer.Write( noAttemptsTimer );
                    writer.Write( noAttemptsHornandLightActive );
                    writer.Write( noAttemptsCounter );
                    writer.Write( noAttemptsRefusalCounter );

                    writer.Write( highBracVtcStartEnabled );
                    writer.Write( highBracVtcRetestEnabled );

                    writer.Write( quickTestEnabled ); 
                    writer.Write( bracCompensationEnabled ); 
                    writer.Write( adjustInternalCalOnStability ); 
                    writer.Write( countAbortsTowardNoAttempts );
                    writer.Write( retestForEngineOnStallProtect );
                    writer.Write( noAttemptsForStartup );
                    writer.Write( stallProtectEnabledWithNoAttempts );
                }


                if ( preamble.layout >= 20 )
                {
                    // Layout 20 is the largest group before layout 21. It closes with
                    // overrideStartsHoursLimit and, only for a layout-20 block, the padding below.
                    writer.Write( powerDisconnectMinutes );
                    writer.Write( lockoutAfterRetestRefused );
                    writer.Write( temporaryLockoutRetestMinutes );
                    writer.Write( abortIfSuckAfterTest );
                    writer.Write( alwaysPlayVioAlert );
                    writer.Write( endStallProtectOnHandsetDisconnect );

                    writer.Write( playNyAlertOnRetestFail );

                    writer.Write( emiCorrectionAbortEnabled );

                    writer.Write( vtcHornDelay );
                    writer.Write( vtcHoldoffSec );
                    writer.Write( noBlowWaitRefresh );
                    writer.Write( logStallProtectDisallowed );

                    // The event added at layout 20 goes into the lists in a different order from
                    // layout 18: maximum violations, count-to-overall, alert flag, grace period,
                    // then maxConsecutiveFails. The write order here, not the pattern of earlier
                    // groups, fixes the layout.
                    writer.Write( maxVioConsecutiveFails );
                    writer.Write( vioConsecutiveFailsCountToOverall );
                    writer.Write( alertRecordedConsecutiveFails );
                    writer.Write( gracePeriodConsecutiveFails.ToByteArray() );
                    writer.Write( maxConsecutiveFails );

                    // The bypass settings come as a flag followed by its 2-byte grace period.
                    writer.Write( recallAfterBypass );
                    writer.Write( gracePeriodAfterBypass.ToByteArray() );

                    writer.Write( overrideStartsHoursLimit );

                    // Only a block with layout exactly 20 ends with these 5 zero bytes. From
                    // layout 21 the dstStartCurrent group follows overrideStartsHoursLimit
                    // directly, with no padding in between.
                    if ( preamble.layout == 20 )
                    {
                        byte[] empty = new byte[5];
                        writer.Write( empty );
                    }
                }

                if ( preamble.layout >= 21 )
                {
                    // Four values from their own ToByteArray, current period start and end first,
                    // then next period start and end.
                    writer.Write( dstStartCurrent.ToByteArray() );
                    writer.Write( dstEndCurrent.ToByteArray() );
                    writer.Write( dstStartNext.ToByteArray() );
                    writer.Write( dstEndNext.ToByteArray() );
                    // timeZoneMinutes is written only for layouts of 21 and above, in addition to
                    // timeZone at 220 in the fixed part.
                    writer.Write( timeZoneMinutes );

                    // Ten pairs, each an event followed by its per-minute count. The pair order is
                    // part of the layout, not just which events are set.
                    writer.Write( repeatedEventRecallEvent1 );
                    writer.Write( repeatedEventRecallNumPerMin1 );
                    writer.Write( repeatedEventRecallEvent2 );
                    writer.Write( repeatedEventRecallNumPerMin2 );
                    writer.Write( repeatedEventRecallEvent3 );
                    writer.Write( repeatedEventRecallNumPerMin3 );
                    writer.Write( repeatedEventRecallEvent4 );
                    writer.Write( repeatedEventRecallNumPerMin4 );
                    writer.Write( repeatedEventRecallEvent5 );
                    writer.Write( repeatedEventRecallNumPerMin5 );
                    writer.Write( repeatedEventRecallEvent6 );
                    writer.Write( repeatedEventRecallNumPerMin6 );
                    writer.Write( repeatedEventRecallEvent7 );
                    writer.Write( repeatedEventRecallNumPerMin7 );
                    writer.Write( repeatedEventRecallEvent8 );
                    writer.Write( repeatedEventRecallNumPerMin8 );
                    writer.Write( repeatedEventRecallEvent9 );
                    writer.Write( repeatedEventRecallNumPerMin9 );
                    writer.Write( repeatedEventRecallEvent10 );
                    writer.Write( repeatedEventRecallNumPerMin10 );

                    // Three logging settings sit between the recall pairs and the arrival
                    // settings.
                    writer.Write( logIgnitionSwitchChange );
                    writer.Write( logAlertStateRetest );

                    writer.Write( logVoltageOnEngineStateChange );

                    // Seven arrival-related values. The enable comes first, then tone and horn
                    // timings, wait time and attempt limit, then two more settings.
                    writer.Write( vtcArrivalEnabled );
                    writer.Write( arrivalSanctionToneSec );
                    writer.Write( arrivalSanctionHornViolationSec );
                    writer.Write( arrivalVtcWaitTime );
                    writer.Write( maxVtcArrivalAttempts );
                    writer.Write( noLockoutForVtcRefusal );
                    writer.Write( logWaitAfterStartArrivalFail );

                    // Two warn-triggered retest settings, then a timer in minutes.
                    writer.Write( warnRetestRequiresRetest );
                    writer.Write( warnStartupRequiresRetest );
                    writer.Write( warnAdditionalTestTimerMinutes );

                    // The layout-21 event goes into the lists in the same order as layout 20:
                    // maximum violation, count-to-overall, alert flag, then 2-byte grace period.
                    writer.Write( maxVioWarnRetest );
                    writer.Write( vioWarnRetestCountToOverall );
                    writer.Write( alertRecordedWarnRetest );
                    writer.Write( gracePeriodWarnRetest.ToByteArray() );

                    // Two settings close the layout-21 group, directly before the layout-22 serial
                    // number.
                    writer.Write( powerDisconnectedVioTimeMinutes );
                    writer.Write( soundHornOnOverrideExpire );
                }

                if ( preamble.layout >= 22 )
                {
                    // Unlike the relay and camera values in the fixed part, no offset fixes this
                    // width. The overload chosen by its declared type decides how many bytes
                    // precede the 28-byte padding.
                    writer.Write( rtuSerialNumberMate );

                    // Layouts 22 and above always close with these 28 zero bytes after
                    // rtuSerialNumberMate. A group added later under a higher layout would come
                    // after this padding.
                    byte[] empty = new byte[ 28 ];
                    writer.Write( empty );
                }

                // BinaryWriter writes each value into the stream as it goes, so every byte is in
                // ms here. Example: a layout-20 block holds the fixed part, groups 12 to 20 and
                // the 5 pad bytes. A layout-22 block holds groups 12 to 22 and the 28 pad bytes
                // but not the 5.
                return ms.ToArray();
            }

            /// <summary>
            /// Compares two option sets by their ToString dumps. They count as equal exactly when
            /// every public property, preamble included, prints the same text. A null argument
            /// gives false. This is an overload taking the argument by ref, not an override of
            /// Equals(object), so callers must pass a variable. Each call builds two full
            /// reflection dumps.
            /// </summary>
            public bool Equals( ref HandsetOptions opt )
            {
                // Returning here keeps opt.ToString() from being called on null.
                if ( opt == null ) return false;
                
                // String == compares ordinally, character by character. Only what ToString prints
                // takes part, so a serialized value that is not a public property has no effect on
                // the result.
                if ( ToString() == opt.ToString() )
                    return true;

                return false;
            }

            /// <summary>
            /// Dumps every public property as a "Name: value" line, then a dashed separator line. A
            /// null property prints "(null)". Equals uses this text as its key, so changing the
            /// format changes what counts as equal.
            /// </summary>
            public override string ToString()
            {
                // The property list is read by reflection on the first call and reused after that.
                if ( _PropertyInfos == null )
                {
                    // GetProperties() with no arguments returns public properties, static ones
                    // included. GetType() gives the runtime type of the instance that first fills
                    // the cache.
                    _PropertyInfos = this.GetType().GetProperties();
                }

                StringBuilder sb = new StringBuilder();

                foreach ( PropertyInfo pi in _PropertyInfos )
                {
                    // The ?? means the next line never calls ToString on null. As a result a null
                    // property and a property whose value prints as "(null)" produce the same line
                    // and compare equal.
                    object valueObj = pi.GetValue( this, null ) ?? "(null)";

                    // Each value prints through its own ToString. For the 2-byte time types,
                    // whatever that method prints is all Equals sees of them.
                    sb.AppendLine( pi.Name + ": " + valueObj.ToString() );

                    // string is itself an IEnumerable of char and is excluded so it is not listed
                    // character by character. For arrays the "Name: value" line shows only the
                    // type name. The element lines, numbered from 0, are what let Equals tell two
                    // arrays' contents apart. Example: a three-element array adds lines "0: ...",
                    // "1: ..." and "2: ...".
                    if ( ( valueObj is System.Collections.IEnumerable ) && ( pi.PropertyType != typeof( string ) ) )
                    {
                        // The counter restarts at 0 for each property, so element lines are
                        // numbered per array.
                        int i = 0;
                        foreach ( object obj in ( valueObj as System.Collections.IEnumerable ) )
                            sb.AppendLine( i++ + ": " + obj.ToString() );
                    }
                }

                // The separator ends each dump, so every dump closes with the same line whatever
                // its properties.
                sb.AppendLine( "----------------------------------------------------------------------" );

                // A fresh string is built on every call, and only the property list is kept
                // between calls.
                return sb.ToString();
            }
        }
    }

    #endregion L250 HandSet Options

}
