''' <summary>
''' Turns numeric game codes into display names and finds an attribute's number from its name. Every
''' table is filled once in New and only read afterwards.
''' </summary>
Public Class Lookup

    ' Names for various codes
    Private FunctionNames As New Hashtable
    ''' <summary>
    ''' Event codes to names, read only by OnName. The keys are Int32, so OnName converts its Long
    ''' argument before the lookup; a boxed Long would never match.
    ''' </summary>
    Private OnNames As New Hashtable
    ''' <summary>
    ''' Action codes to names, read only by ActionName. Keys 0 to 34 are consecutive, and 100, 102,
    ''' 111 and 136 follow after a gap.
    ''' </summary>
    Private ActionNames As New Hashtable
    ''' <summary>
    ''' Operator codes to names, read only by OpName. Keys 0 to 75 are consecutive, followed by 100,
    ''' 110 and 999. Two keys share the name "User", so the name alone does not identify the code.
    ''' </summary>
    Private OperatorNames As New Hashtable
    ''' <summary>
    ''' Keyed by bit position 0 to 31, not by bit mask, and read by CanFlagName. Every position in
    ''' that range has a name.
    ''' </summary>
    Private CanFlagNames As New Hashtable
    ''' <summary>
    ''' Keyed by bit position 0 to 31 and read by FlagName. Position 16 is stored with the text
    ''' "Null", which is an ordinary string and not a missing entry.
    ''' </summary>
    Private FlagNames As New Hashtable
    ''' <summary>
    ''' Keyed by bit position and read by NanoFlagName. Unlike CanFlagNames and FlagNames, this
    ''' table does not cover every position from 0 to 31.
    ''' </summary>
    Private NanoFlagNames As New Hashtable
    ''' <summary>
    ''' Slot numbers for weapons, read by PlacementWeaponFlagName. The armor and implant tables
    ''' below reuse the same numbers for different slots.
    ''' </summary>
    Private PlacementWeaponFlagNames As New Hashtable
    ''' <summary>
    ''' Slot numbers 1 to 15 for armor, read by PlacementArmorFlagName.
    ''' </summary>
    Private PlacementArmorFlagNames As New Hashtable
    ''' <summary>
    ''' Slot numbers 1 to 13 for implants, read by PlacementImplantFlagName.
    ''' </summary>
    Private PlacementImplantFlagNames As New Hashtable
    ''' <summary>
    ''' The main attribute table. AttributeName reads it, and AttributeValue reads it for attributes
    ''' 339, 436 and 440, whose values are themselves attribute numbers. New inverts it into
    ''' AttributeNums, so its name strings also decide what AttributeNum accepts.
    ''' </summary>
    Private AttributeNames As New Hashtable
    ''' <summary>
    ''' Maps a name back to its number. It holds one number per distinct name and is filled from
    ''' AttributeNames at the end of New.
    ''' </summary>
    Private AttributeNums As New Hashtable
    ''' <summary>
    ''' Values of attribute 76, read by AttributeValue.
    ''' </summary>
    Private EquipmentPageNames As New Hashtable
    ''' <summary>
    ''' Values shared by attributes 60 and 368 in AttributeValue.
    ''' </summary>
    Private ProfessionNames As New Hashtable
    ''' <summary>
    ''' Values shared by attributes 4 and 367 in AttributeValue.
    ''' </summary>
    Private BreedNames As New Hashtable
    ''' <summary>
    ''' Values shared by attributes 59 and 369 in AttributeValue.
    ''' </summary>
    Private GenderNames As New Hashtable
    ''' <summary>
    ''' Values shared by attributes 33 and 213 in AttributeValue.
    ''' </summary>
    Private SideNames As New Hashtable
    ''' <summary>
    ''' Target codes, read by TargetName. It has only five sparse keys, so most numbers take the
    ''' "Target_" fallback.
    ''' </summary>
    Private TargetNames As New Hashtable
    ''' <summary>
    ''' Values of attribute 405, read by AttributeValue.
    ''' </summary>
    Private SchoolNames As New Hashtable
    ''' <summary>
    ''' Values of attribute 251, read by AttributeValue. The keys are sparse codes rather than a run
    ''' of counts.
    ''' </summary>
    Private PetCounterNames As New Hashtable
    ''' <summary>
    ''' Values of attribute 471. Each key is a whole bit mask and is matched only by an exactly
    ''' equal value.
    ''' </summary>
    Private MapsANames As New Hashtable
    ''' <summary>
    ''' Values of attribute 472. As with MapsANames, each key is a whole bit mask.
    ''' </summary>
    Private MapsBNames As New Hashtable
    ''' <summary>
    ''' Values of attribute 47, with keys 0 to 2.
    ''' </summary>
    Private FatnessNames As New Hashtable
    ''' <summary>
    ''' Values of attribute 470. Each key is a single-bit mask, plus 0 for an empty value.
    ''' </summary>
    Private MapOptionNames As New Hashtable
    ''' <summary>
    ''' Keyed by bit position, unlike the mask-keyed MapsANames. AttributeValue walks positions 0 to
    ''' 31 for attribute 224 and looks up each set position here.
    ''' </summary>
    Private FeatureNames As New Hashtable
    ''' <summary>
    ''' Standing names under ordinal keys 1 to 12.
    ''' </summary>
    Private StatusNames As New Hashtable
    ''' <summary>
    ''' Names under ordinal keys 1 to 36.
    ''' </summary>
    Private Status2Names As New Hashtable

    ''' <summary>
    ''' Reports whether bit Position of InputValue is set, counting the lowest bit as 0. Any
    ''' position outside 0 to 31 returns False rather than throwing.
    ''' </summary>
    Private Function CheckBit(ByVal InputValue As Long, ByVal Position As Integer) As Boolean

        ' Starts as False so that an unset bit and any position outside 0 to 31 both fall through
        ' the If blocks unchanged. Only the two assignments to True below can change the result.
        CheckBit = False

        ' Bit 31 gets its own test because &H80000000 is an Integer literal (-2147483648). When it
        ' widens to Long it is sign-extended to &HFFFFFFFF80000000. So the test is true only when
        ' bits 31 to 63 are all set, as for a negative 32-bit value held in a Long such as -1 or
        ' -2147483648. A positive 2147483648 counts as not set.
        If Position = 31 Then
            If (InputValue And &H80000000) = &H80000000 Then
                CheckBit = True
            End If
        ElseIf Position < 31 Then
            ' Covers positions 0 to 30, where 2 ^ Position is an exact Double. For example,
            ' position 4 gives mask 16, and a value of 21 passes. A negative position gives a
            ' fraction that never equals the masked Long. Positions above 31 skip both branches.
            ' Both cases return False.
            If (InputValue And CLng(2 ^ Position)) = (2 ^ Position) Then
                CheckBit = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills every table once per instance. Within one table each key may be added only once; a
    ''' second Add of the same key makes Hashtable.Add throw ArgumentException, and construction
    ''' fails. Names may repeat, e.g. TeleportProxy for both 53082 and 53083.
    ''' </summary>
    Public Sub New()

        'School Names
        SchoolNames.Add(1, "Combat")
        ' School keys start at 1, so an attribute 405 value of 0 finds no entry. AttributeValue
        ' then shows it as "0", and shows 4 as "Psi".
        SchoolNames.Add(2, "Medical")
        SchoolNames.Add(3, "Protection")
        SchoolNames.Add(4, "Psi")
        SchoolNames.Add(5, "Space")

        'Pet Count Getter-names
        PetCounterNames.Add(0, "Has Exactly 0 Pets")
        ' The keys are codes, not plain counts: only 0, 1, 1001, 2001, 7001 and 7002 have phrases.
        ' A Pets value of 2 or 1002 finds nothing, and AttributeValue shows its digits.
        PetCounterNames.Add(1, "Has At Most 0 Regular Pets")
        PetCounterNames.Add(1001, "Has At Most 0 Healing Pets")
        PetCounterNames.Add(2001, "Has At Most 0 Psychosis Pets")
        PetCounterNames.Add(7001, "Has At Most 0 Mindcontrolled Pets")
        PetCounterNames.Add(7002, "Has At Most 1 Mindcontrolled Pets")

        'MapsA
        MapsANames.Add(0, "None")
        ' Each key is a single bit, so one MapsA value can carry several maps. AttributeValue only
        ' names a value that equals one key exactly.
        MapsANames.Add(1, "4 Holes")
        ' The keys double at each step, up to 1073741824 for bit 30. A key's bit position is
        ' therefore its base-2 logarithm: 256 is bit 8, named "Deep Artery Valley".
        MapsANames.Add(2, "Aegean")
        MapsANames.Add(4, "Athen Shire")
        MapsANames.Add(8, "Athen West")
        MapsANames.Add(16, "Avalon")
        MapsANames.Add(32, "Belial Forest")
        MapsANames.Add(64, "Broken Shores")
        MapsANames.Add(128, "Central Artery Valley")
        MapsANames.Add(256, "Deep Artery Valley")
        MapsANames.Add(512, "Eastern Fouls Plains")
        MapsANames.Add(1024, "Galway County")
        MapsANames.Add(2048, "Lush Fields")
        MapsANames.Add(4096, "Milky Way")
        MapsANames.Add(8192, "Mort")
        MapsANames.Add(16384, "Newland")
        MapsANames.Add(32768, "Omni Forest")
        MapsANames.Add(65536, "Omni-1 Entertainment District")
        MapsANames.Add(131072, "Perpetual Wastelands")
        MapsANames.Add(262144, "Pleasant Meadows")
        MapsANames.Add(524288, "Southern Artery Valley")
        MapsANames.Add(1048576, "Southern Fouls Hills")
        MapsANames.Add(2097152, "Stret East Bank")
        MapsANames.Add(4194304, "The Longest Road")
        MapsANames.Add(8388608, "Tir City")
        MapsANames.Add(16777216, "Tir County")
        MapsANames.Add(33554432, "Upper Stret East Bank")
        MapsANames.Add(67108864, "Varmint Woods")
        MapsANames.Add(134217728, "Andromeda")
        MapsANames.Add(268435456, "Old Athen")
        MapsANames.Add(536870912, "Bay of Rome")
        MapsANames.Add(1073741824, "Clondyke")
        ' The bit-31 mask 2147483648 does not fit in an Integer, so CInt stores it as the Int32
        ' value -2147483648. Without CInt the key would be a boxed Long that the Int32 lookups in
        ' AttributeValue never match. An attribute value of -2147483648 finds "Dry Wastes", while
        ' a positive 2147483648 overflows Convert.ToInt32 first.
        MapsANames.Add(CInt(-2147483648), "Dry Wastes")

        'MapsB
        MapsBNames.Add(0, "None")
        ' Like MapsANames, this table pairs 0 with "None" and then uses one key per single bit.
        MapsBNames.Add(1, "Omni-1 - HQ")
        MapsBNames.Add(2, "Omni-1 - Trade")
        MapsBNames.Add(4, "Plains of Salt")
        MapsBNames.Add(8, "Rome Blue District")
        MapsBNames.Add(16, "Rome Green District")
        MapsBNames.Add(32, "Rome Red District")
        MapsBNames.Add(64, "Stret West Bank")
        MapsBNames.Add(128, "The Reck")
        MapsBNames.Add(256, "The Spur")
        MapsBNames.Add(512, "Three Craters")
        MapsBNames.Add(1024, "Broken Crest")
        MapsBNames.Add(2048, "Borealis City")
        MapsBNames.Add(4096, "Newland City")
        MapsBNames.Add(8192, "Gangly Mountains")
        MapsBNames.Add(16384, "Galway County")
        ' The keys jump from 16384 (bit 14) to 16777216 (bit 24). A MapsB value made of one bit
        ' from 15 to 23, such as 32768, therefore has no name and shows as digits.
        MapsBNames.Add(16777216, "Greater Tir County")
        MapsBNames.Add(33554432, "Greater Omni Forest")
        MapsBNames.Add(67108864, "Galway Shire")
        MapsBNames.Add(134217728, "Holes in the Wall")
        MapsBNames.Add(268435456, "Mutant Domain")
        MapsBNames.Add(536870912, "Newland Desert")
        MapsBNames.Add(1073741824, "Wailing Wastes")
        ' This is the same negative Int32 key as the last MapsA entry, and only an attribute value
        ' of -2147483648 reaches it.
        MapsBNames.Add(CInt(-2147483648), "Wartorn Valley")

        'Fatness
        FatnessNames.Add(0, "Thin")
        ' Keys run from 0 to 2, so a Fatness value of 1 gives "Normal" and any value from 3 upward
        ' shows as digits.
        FatnessNames.Add(1, "Normal")
        FatnessNames.Add(2, "Fat")

        'MapOption
        MapOptionNames.Add(0, "None")
        ' Keys 1 to 16 are single bits, ending with Arrow at bit 4. A value with two bits set has
        ' no entry here.
        MapOptionNames.Add(1, "Side")
        MapOptionNames.Add(2, "Monsters")
        MapOptionNames.Add(4, "People")
        MapOptionNames.Add(8, "Machines")
        MapOptionNames.Add(16, "Arrow")

        'Equipment Pages
        EquipmentPageNames.Add(0, "Misc")
        ' Keys 0 to 5 are the attribute 76 value itself, so 3 gives "Implant" and 6 shows as "6".
        EquipmentPageNames.Add(1, "Weapon")
        EquipmentPageNames.Add(2, "Armor")
        EquipmentPageNames.Add(3, "Implant")
        EquipmentPageNames.Add(4, "NPC")
        EquipmentPageNames.Add(5, "Spirit")


        ' Weapons: Placement values
        PlacementWeaponFlagNames.Add(1, "HUD1")
        ' The same number names a different slot in each placement table. For example, 6 is
        ' RightHand here, LeftShoulder for armor and LeftArm for implants, so a number only means
        ' something together with the getter that looks it up.
        PlacementWeaponFlagNames.Add(2, "HUD3")
        PlacementWeaponFlagNames.Add(3, "UTIL1")
        PlacementWeaponFlagNames.Add(4, "UTIL2")
        PlacementWeaponFlagNames.Add(5, "UTIL3")
        PlacementWeaponFlagNames.Add(6, "RightHand")
        PlacementWeaponFlagNames.Add(7, "BELT")
        PlacementWeaponFlagNames.Add(8, "LeftHand")
        PlacementWeaponFlagNames.Add(9, "NCU1")
        PlacementWeaponFlagNames.Add(10, "NCU2")
        PlacementWeaponFlagNames.Add(11, "NCU3")
        PlacementWeaponFlagNames.Add(12, "NCU4")
        PlacementWeaponFlagNames.Add(13, "NCU5")
        PlacementWeaponFlagNames.Add(14, "NCU6")
        PlacementWeaponFlagNames.Add(15, "HUD2")

        ' Armors: Placement values
        PlacementArmorFlagNames.Add(1, "Neck")
        ' Only keys 2, 5 and 11 carry the same name here and in the implant table (Head, Chest and
        ' Legs).
        PlacementArmorFlagNames.Add(2, "Head")
        PlacementArmorFlagNames.Add(3, "Back")
        PlacementArmorFlagNames.Add(4, "RightShoulder")
        PlacementArmorFlagNames.Add(5, "Chest")
        PlacementArmorFlagNames.Add(6, "LeftShoulder")
        PlacementArmorFlagNames.Add(7, "RightArm")
        PlacementArmorFlagNames.Add(8, "Hands")
        PlacementArmorFlagNames.Add(9, "LeftArm")
        PlacementArmorFlagNames.Add(10, "RightWrist")
        PlacementArmorFlagNames.Add(11, "Legs")
        PlacementArmorFlagNames.Add(12, "LeftWrist")
        PlacementArmorFlagNames.Add(13, "RightFinger")
        PlacementArmorFlagNames.Add(14, "Feet")
        PlacementArmorFlagNames.Add(15, "LeftFinger")

        ' Implants: Placement values
        PlacementImplantFlagNames.Add(1, "Eye")
        PlacementImplantFlagNames.Add(2, "Head")
        PlacementImplantFlagNames.Add(3, "Ear")
        PlacementImplantFlagNames.Add(4, "RightArm")
        PlacementImplantFlagNames.Add(5, "Chest")
        PlacementImplantFlagNames.Add(6, "LeftArm")
        PlacementImplantFlagNames.Add(7, "RightWrist")
        PlacementImplantFlagNames.Add(8, "Waist")
        PlacementImplantFlagNames.Add(9, "LeftWrist")
        PlacementImplantFlagNames.Add(10, "RightHand")
        PlacementImplantFlagNames.Add(11, "Legs")
        PlacementImplantFlagNames.Add(12, "LeftHand")
        PlacementImplantFlagNames.Add(13, "Feet")

        ' Various flags
        FlagNames.Add(0, "VisibleFlag")
        ' The keys are bit positions rather than masks. FlagName therefore expects 0 to 31; it
        ' does not expect 1, 2, 4 and so on, so asking for 4 gives "TurnOnUse", which is bit 4
        ' (mask 16).
        FlagNames.Add(1, "ModifiedDescription")
        FlagNames.Add(2, "ModifiedName")
        FlagNames.Add(3, "CanBeTemplateItem")
        FlagNames.Add(4, "TurnOnUse")
        FlagNames.Add(5, "HasMultipleCount")
        FlagNames.Add(6, "LockedFlag")
        FlagNames.Add(7, "OpenFlag")
        FlagNames.Add(8, "ItemSocialArmour")
        FlagNames.Add(9, "TellCollision")
        FlagNames.Add(10, "NoSelectionIndicator")
        FlagNames.Add(11, "UseEmptyDestruct")
        FlagNames.Add(12, "Stationary")
        FlagNames.Add(13, "Repulsive")
        FlagNames.Add(14, "DefaultTarget")
        FlagNames.Add(15, "ItemTextureOverride")
        FlagNames.Add(16, "Null")
        FlagNames.Add(17, "HasAnimation")
        FlagNames.Add(18, "HasRotation")
        FlagNames.Add(19, "WantCollision")
        FlagNames.Add(20, "WantSignals")
        FlagNames.Add(21, "HasSentFirstIIR")
        FlagNames.Add(22, "HasEnergy")
        FlagNames.Add(23, "MirrorInLeftHand")
        FlagNames.Add(24, "IllegalClan")
        FlagNames.Add(25, "IllegalOmni")
        FlagNames.Add(26, "NoDrop")
        FlagNames.Add(27, "Unique")
        FlagNames.Add(28, "CanBeAttacked")
        FlagNames.Add(29, "DisableFalling")
        FlagNames.Add(30, "HasDamage")
        FlagNames.Add(31, "DisableStatelCollision")

        ' Nano Flags
        NanoFlagNames.Add(0, "VisibleFlag")
        ' VisibleFlag at 0 and TurnOnUse at 4 also appear in FlagNames. The tables are separate,
        ' and each getter reads only its own.
        NanoFlagNames.Add(1, "NoResistCannotFumble")
        NanoFlagNames.Add(2, "IsShapeChange")
        NanoFlagNames.Add(3, "BreakOnAttack")
        NanoFlagNames.Add(4, "TurnOnUse")
        NanoFlagNames.Add(5, "BreakOnDebuff")
        NanoFlagNames.Add(6, "BreakOnInterval")
        NanoFlagNames.Add(7, "BreakOnSpellAttack")
        NanoFlagNames.Add(8, "NoRemoveNoNCUFriendly")
        NanoFlagNames.Add(12, "NoIIR")
        NanoFlagNames.Add(13, "NoResist")
        NanoFlagNames.Add(14, "NotRemovable")
        NanoFlagNames.Add(15, "IsHostile")
        NanoFlagNames.Add(16, "IsBuff")
        NanoFlagNames.Add(17, "IsDebuff")
        NanoFlagNames.Add(18, "PlayshiftRequirements")
        NanoFlagNames.Add(19, "NoTimerNotify")
        NanoFlagNames.Add(20, "NoTimeoutNotify")
        NanoFlagNames.Add(21, "DontRemoveOnDeath")
        NanoFlagNames.Add(22, "DontBreakOnAttack")
        NanoFlagNames.Add(23, "CannotRefresh")
        NanoFlagNames.Add(24, "IsHidden")
        NanoFlagNames.Add(25, "ClassDebuffMMBM")
        NanoFlagNames.Add(26, "ClassDebuffMCTS")
        NanoFlagNames.Add(27, "ClassDebuffPMSI")
        NanoFlagNames.Add(28, "ClassCombatBuff")
        NanoFlagNames.Add(29, "ClassAoE")
        NanoFlagNames.Add(30, "ClassRootOrSnare")
        NanoFlagNames.Add(31, "ClassPanic")

        ' Can flags
        CanFlagNames.Add(0, "Carry")
        ' All 32 positions from 0 to 31 are filled, so CanFlagName returns Nothing only for
        ' positions outside that range.
        CanFlagNames.Add(1, "Sit")
        CanFlagNames.Add(2, "Wear")
        CanFlagNames.Add(3, "Use")
        CanFlagNames.Add(4, "ConfirmUse")
        CanFlagNames.Add(5, "Eat")
        CanFlagNames.Add(6, "TutorChip")
        CanFlagNames.Add(7, "TutorDevice")
        CanFlagNames.Add(8, "BreakingAndEntering")
        CanFlagNames.Add(9, "Stackable")
        CanFlagNames.Add(10, "NoAmmoWeaponFlag")
        CanFlagNames.Add(11, "BurstWeaponFlag")
        CanFlagNames.Add(12, "FlingShotWeaponFlag")
        CanFlagNames.Add(13, "FullAutoWeaponFlag")
        CanFlagNames.Add(14, "AimedShotWeaponFlag")
        CanFlagNames.Add(15, "BowSpecialAttackWeaponFlag")
        CanFlagNames.Add(16, "ThrowAttackWeaponFlag")
        CanFlagNames.Add(17, "SneakAttackWeaponFlag")
        CanFlagNames.Add(18, "FastAttackWeaponFlag")
        CanFlagNames.Add(19, "DisarmTrapsFlag")
        CanFlagNames.Add(20, "AutoSelect")
        CanFlagNames.Add(21, "ApplyOnFriendly")
        CanFlagNames.Add(22, "ApplyOnHostile")
        CanFlagNames.Add(23, "ApplyOnSelf")
        CanFlagNames.Add(24, "CantSplit")
        CanFlagNames.Add(25, "BrawlSpecialAttackWeaponFlag")
        CanFlagNames.Add(26, "DimachSpecialAttackWeaponFlag")
        CanFlagNames.Add(27, "EnableHandAttractors")
        CanFlagNames.Add(28, "CanBeWornWithSocialArmor")
        ' Names here may contain a slash, as this one does. CanFlagName returns them exactly as
        ' stored, because no Replace is applied to this table.
        CanFlagNames.Add(29, "CanParry/Riposte")
        CanFlagNames.Add(30, "CanBeParried/Riposted")
        CanFlagNames.Add(31, "ApplyOnFightingTarget")

        ' char Features (Unsure not all of these are correct)


        FeatureNames.Add(0, "PVP")               '00000000 00000000 00000000 00000001
        ' The keys are the bit positions that AttributeValue passes to CheckBit. Each trailing
        ' comment shows the matching 32-bit mask with the lowest bit on the right.
        FeatureNames.Add(1, "Fighting")          '00000000 00000000 00000000 00000010

        FeatureNames.Add(2, "Moving")            '00000000 00000000 00000000 00000100
        FeatureNames.Add(3, "NoFalling")         '00000000 00000000 00000000 00001000

        FeatureNames.Add(4, "ImplantAccess")     '00000000 00000000 00000000 00010000
        FeatureNames.Add(5, "ChatDisabled")      '00000000 00000000 00000000 00100000

        FeatureNames.Add(6, "SkillTimeDisabled") '00000000 00000000 00000000 01000000
        FeatureNames.Add(7, "ConcealmentActivated") '00000000 00000000 00000000 10000000

        FeatureNames.Add(8, "CannotCryForHelp")  '00000000 00000000 00000001 00000000
        FeatureNames.Add(9, "VicinityInfoDisabled") '00000000 00000000 00000010 00000000

        FeatureNames.Add(10, "AttackDisabled")   '00000000 00000000 00000100 00000000
        FeatureNames.Add(11, "OnGrid")           '00000000 00000000 00001000 00000000

        FeatureNames.Add(12, "BankAccess")       '00000000 00000000 00010000 00000000
        FeatureNames.Add(13, "Zoning")           '00000000 00000000 00100000 00000000

        FeatureNames.Add(14, "CannotHelp")       '00000000 00000000 01000000 00000000
        FeatureNames.Add(15, "CanWalkOnLand")    '00000000 00000000 10000000 00000000

        ' Key 17 follows 15, so position 16 has no name. A value of 131072 is bit 17 and names
        ' "CanSwimInWater".
        FeatureNames.Add(17, "CanSwimInWater")   '00000000 00000010 00000000 00000000
        FeatureNames.Add(18, "CanFlyInAir")      '00000000 00000100 00000000 00000000

        FeatureNames.Add(19, "CantTerminate")    '00000000 00001000 00000000 00000000

        ' Bit 24 is the mask 16777216. Position 25, between this entry and the next, has no name.
        FeatureNames.Add(24, "Anon")             '00000001 00000000 00000000 00000000

        ' This is the highest feature key: 67108864 gives "PVPEnabled". Set bits at positions 27
        ' to 31 all fall back to "Feature_" plus their position.
        FeatureNames.Add(26, "PVPEnabled")       '00000100 00000000 00000000 00000000

        ' Profession level values from Attribute 60
        ProfessionNames.Add(0, "Unknown")
        ' Keys 0 to 15 are consecutive, so AttributeValue names attributes 60 and 368 only for
        ' values in that range. For example, 11 gives "Nano-Technician" and 16 gives "16".
        ProfessionNames.Add(1, "Soldier")
        ProfessionNames.Add(2, "Martial Artist")
        ProfessionNames.Add(3, "Engineer")
        ProfessionNames.Add(4, "Fixer")
        ProfessionNames.Add(5, "Agent")
        ProfessionNames.Add(6, "Adventurer")
        ProfessionNames.Add(7, "Trader")
        ProfessionNames.Add(8, "Bureaucrat")
        ProfessionNames.Add(9, "Enforcer")
        ProfessionNames.Add(10, "Doctor")
        ProfessionNames.Add(11, "Nano-Technician")
        ProfessionNames.Add(12, "Meta-Physicist")
        ProfessionNames.Add(13, "Monster")
        ProfessionNames.Add(14, "Keeper")
        ProfessionNames.Add(15, "Shade")

        'Breed values from attribute 4
        BreedNames.Add(0, "Nothing")
        ' Keys 0 to 7 are consecutive. For attributes 4 and 367, 3 gives "Nanomage" and 8 shows as
        ' "8".
        BreedNames.Add(1, "Solitus")
        BreedNames.Add(2, "Opifex")
        BreedNames.Add(3, "Nanomage")
        BreedNames.Add(4, "Atrox")
        BreedNames.Add(5, "Special")
        BreedNames.Add(6, "Monster")
        BreedNames.Add(7, "Human monster")

        'GenderNames
        GenderNames.Add(0, "NONE")
        ' Keys 0 to 3. For attributes 59 and 369, 3 gives "Female".
        GenderNames.Add(1, "Uni")
        GenderNames.Add(2, "Male")
        GenderNames.Add(3, "Female")

        'SideNames
        SideNames.Add(0, "Neutral")
        ' Keys 0 to 7. For attributes 33 and 213, 5 gives "Guardian".
        SideNames.Add(1, "Clan")
        SideNames.Add(2, "Omni")
        SideNames.Add(3, "Monster")
        SideNames.Add(4, "Advisor")
        SideNames.Add(5, "Guardian")
        SideNames.Add(6, "Gm")
        SideNames.Add(7, "Mixed")


        ' Status table

        StatusNames.Add(1, "Dreaded")    '   1-199
        ' The keys are ordinals 1 to 12, not the numeric ranges in the trailing comments. A
        ' standing such as 500 is not a key in this table.
        StatusNames.Add(2, "Hated")       ' 200-749
        StatusNames.Add(3, "Enemy")      ' 750-5000
        StatusNames.Add(4, "Wanted")     ' 5001-30000
        StatusNames.Add(5, "Disliked")   ' 30001 -125000
        StatusNames.Add(6, "Indifferent") 'We dont knowat the moment
        StatusNames.Add(7, "Neutral") '  0-20000 
        StatusNames.Add(8, "Liked")      '20001-80000
        StatusNames.Add(9, "Ally") 'We dont knowat the moment
        StatusNames.Add(10, "Friend") '50001-150000
        StatusNames.Add(11, "Close friend") '150001-450000
        StatusNames.Add(12, "Family") '450001-     

        ' Keys 1 to 36 are consecutive ordinals with no 0 entry.
        Status2Names.Add(1, "Luminous")
        Status2Names.Add(2, "Splendent")
        Status2Names.Add(3, "Metoric")
        Status2Names.Add(4, "Balanced")
        Status2Names.Add(5, "Casual")
        Status2Names.Add(6, "Uncertain")
        Status2Names.Add(7, "Dusky")
        Status2Names.Add(8, "Gloomy")
        Status2Names.Add(9, "Nocturnal")
        Status2Names.Add(10, "Radient")
        Status2Names.Add(11, "Splendid")
        Status2Names.Add(12, "Blazing")
        Status2Names.Add(13, "Unsettled")
        Status2Names.Add(14, "Undetermined")
        Status2Names.Add(15, "Undecided")
        Status2Names.Add(16, "Benighted")
        Status2Names.Add(17, "Noctivagant")
        Status2Names.Add(18, "Noctivagous")
        Status2Names.Add(19, "Cloudless")
        Status2Names.Add(20, "Loustrous")
        Status2Names.Add(21, "Shiny")
        Status2Names.Add(22, "Doubtful")
        Status2Names.Add(23, "Dubious")
        Status2Names.Add(24, "Undefinable")
        Status2Names.Add(25, "Shady")
        Status2Names.Add(26, "Adumbrated")
        Status2Names.Add(27, "Darkened")
        Status2Names.Add(28, "Vivid")
        Status2Names.Add(29, "Bright")
        Status2Names.Add(30, "Scintillant")
        Status2Names.Add(31, "Vague")
        Status2Names.Add(32, "Indeterminated")
        Status2Names.Add(33, "Ambiguous")
        Status2Names.Add(34, "Murky")
        Status2Names.Add(35, "Dark")
        Status2Names.Add(36, "Black")

        ' Targets
        TargetNames.Add(1, "Self")
        TargetNames.Add(2, "Wearer")
        TargetNames.Add(3, "Target")
        TargetNames.Add(14, "FightingTarget")
        TargetNames.Add(23, "SelectedTarget")

        ' On-events
        OnNames.Add(0, "OnUse")
        ' The keys skip several numbers besides 6 and 11, namely 17, 21, 22 and 28 to 36. Each
        ' missing number takes OnName's "On_" fallback.
        OnNames.Add(1, "OnRepair")
        OnNames.Add(2, "OnWield")
        OnNames.Add(3, "OnTargetInVicinity")
        OnNames.Add(4, "OnUseItemOn")
        OnNames.Add(5, "OnHit")
        OnNames.Add(7, "OnCreate")
        OnNames.Add(8, "OnEffects")
        OnNames.Add(9, "OnRun")
        OnNames.Add(10, "OnActivate")
        OnNames.Add(12, "OnStartEffect")
        OnNames.Add(13, "OnEndEffect")
        OnNames.Add(14, "OnWear")
        OnNames.Add(15, "OnUseFailed")
        OnNames.Add(16, "OnEnter")
        OnNames.Add(18, "OnOpen")
        OnNames.Add(19, "OnClose")
        OnNames.Add(20, "OnTerminate")
        OnNames.Add(23, "OnEndCollide")
        OnNames.Add(24, "OnFriendlyInVicinity")
        OnNames.Add(25, "OnEnemyInVicinity")
        OnNames.Add(26, "PersonalModifier")
        OnNames.Add(27, "OnFailure")
        ' This is the only key above 27, so OnName(37) gives "OnTrade", while 30 gives "On_30".
        OnNames.Add(37, "OnTrade")


        ' Actions
        ActionNames.Add(0, "Any")
        ' After 34 the keys jump to 100, 102, 111 and 136. ActionName(101) finds nothing and gives
        ' "Action_101".
        ActionNames.Add(1, "Get")
        ActionNames.Add(2, "Drop")
        ActionNames.Add(3, "ToUse")
        ActionNames.Add(4, "Repair")
        ActionNames.Add(5, "UseItemOnItem")
        ActionNames.Add(6, "ToWear")
        ActionNames.Add(7, "ToRemove")
        ActionNames.Add(8, "ToWield")
        ActionNames.Add(9, "ToUnWield")
        ActionNames.Add(10, "Split")
        ActionNames.Add(11, "Attack")
        ActionNames.Add(12, "AMS")
        ActionNames.Add(13, "DMS")
        ActionNames.Add(14, "DoubleAttack")
        ActionNames.Add(15, "Idle")
        ActionNames.Add(16, "CombatIdle")
        ActionNames.Add(17, "Walk")
        ActionNames.Add(18, "Run")
        ActionNames.Add(19, "Sneak")
        ActionNames.Add(20, "Crawl")
        ActionNames.Add(21, "AimedShot")
        ActionNames.Add(22, "Burst")
        ActionNames.Add(23, "FullAuto")
        ActionNames.Add(24, "LeftAttack")
        ActionNames.Add(25, "FastAttack")
        ActionNames.Add(26, "CombatIdleStart")
        ActionNames.Add(27, "CombatIdleEnd")
        ActionNames.Add(28, "FlingShot")
        ActionNames.Add(29, "SneakAttack")
        ActionNames.Add(30, "Terminate")
        ActionNames.Add(31, "Impact")
        ActionNames.Add(32, "UseItemOnCharacter")
        ActionNames.Add(33, "LeftFoot1")
        ActionNames.Add(34, "RightFoot1")
        ActionNames.Add(100, "Open")
        ActionNames.Add(102, "Close")
        ActionNames.Add(111, "ToTriggerTargetInVicinity")
        ActionNames.Add(136, "PlayshiftRequirements")


        ' Operators
        OperatorNames.Add(0, "Equal To")
        ' Keys 0 to 75 are consecutive. Some entries name comparisons and others name subjects or
        ' tests, but all of them go through the same OpName lookup.
        OperatorNames.Add(1, "Less Than")
        OperatorNames.Add(2, "Greater Than")
        OperatorNames.Add(3, "Or")
        OperatorNames.Add(4, "And")
        OperatorNames.Add(5, "Time_Less")
        OperatorNames.Add(6, "Time_Larger")
        OperatorNames.Add(7, "Item_Has")
        OperatorNames.Add(8, "Item_HasNot")
        OperatorNames.Add(9, "ID")
        OperatorNames.Add(10, "TargetID")
        OperatorNames.Add(11, "TargetSignal")
        OperatorNames.Add(12, "TargetStat")
        OperatorNames.Add(13, "Primary_Item")
        OperatorNames.Add(14, "Secondary_Item")
        OperatorNames.Add(15, "Area")
        OperatorNames.Add(16, "User")
        OperatorNames.Add(17, "ItemAnim")
        OperatorNames.Add(18, "Target")
        OperatorNames.Add(19, "Self")
        OperatorNames.Add(20, "Signal")
        OperatorNames.Add(21, "OnSecondaryItem")
        OperatorNames.Add(22, "Is Set")
        OperatorNames.Add(23, "BitOr")
        OperatorNames.Add(24, "Not Equal To")
        OperatorNames.Add(25, "Illegal")
        ' "User" is also stored under 16. Hashtable allows repeated values, so OpName(16) and
        ' OpName(26) both return "User", and the text cannot be mapped back to one code.
        OperatorNames.Add(26, "User")
        OperatorNames.Add(27, "OnValidTarget")
        OperatorNames.Add(28, "OnInvalidTarget")
        OperatorNames.Add(29, "OnValidUser")
        OperatorNames.Add(30, "OnInvalidUser")
        OperatorNames.Add(31, "HasWornItem")
        OperatorNames.Add(32, "HasNotWornItem")
        OperatorNames.Add(33, "HasWieldedItem")
        OperatorNames.Add(34, "HasNotWieldedItem")
        OperatorNames.Add(35, "HasFormula")
        OperatorNames.Add(36, "HasNotFormula")
        OperatorNames.Add(37, "OnGeneralBeholder")
        OperatorNames.Add(38, "IsValid")
        OperatorNames.Add(39, "IsInvalid")
        OperatorNames.Add(40, "IsAlive")
        OperatorNames.Add(41, "IsWithinVicinity")
        OperatorNames.Add(42, "Not")
        OperatorNames.Add(43, "IsWithinWeaponRange")
        ' The trailing space is part of the stored text, so OpName(44) returns "IsNPC " with the
        ' space.
        OperatorNames.Add(44, "IsNPC ")
        OperatorNames.Add(45, "IsFighting")
        OperatorNames.Add(46, "IsAttacked")
        OperatorNames.Add(47, "IsAnyoneLooking")
        OperatorNames.Add(48, "IsFoe")
        OperatorNames.Add(49, "IsInDungeon")
        OperatorNames.Add(50, "IsSameAs")
        OperatorNames.Add(51, "DistanceTo")
        OperatorNames.Add(52, "IsInNoFightingArea")
        OperatorNames.Add(53, "Template_Compare")
        OperatorNames.Add(54, "Min_Max_Level_Compare")
        OperatorNames.Add(55, "Area_XMinMax")
        OperatorNames.Add(56, "Area_ZMinMax")
        OperatorNames.Add(57, "MonsterTemplate")
        OperatorNames.Add(58, "HasMaster")
        OperatorNames.Add(59, "CanExecuteFormulaOnTarget")
        OperatorNames.Add(60, "Area_TargetInVicinity")
        OperatorNames.Add(61, "IsUnderHeavyAttack")
        OperatorNames.Add(62, "IsLocationOk")
        OperatorNames.Add(63, "IsNotTooHighLevel")
        OperatorNames.Add(64, "HasChangedRoomWhileFighting")
        OperatorNames.Add(65, "KullNumberOf")
        OperatorNames.Add(66, "Pets Test")
        OperatorNames.Add(67, "NumberOfItems")
        OperatorNames.Add(68, "PrimaryTemplate")
        OperatorNames.Add(69, "IsTeleporting")
        OperatorNames.Add(70, "IsFlying")
        OperatorNames.Add(71, "ScanForStat")
        OperatorNames.Add(72, "HasMeOnPetlist")
        OperatorNames.Add(73, "TrickleDownLarger")
        OperatorNames.Add(74, "TrickleDownLess")
        OperatorNames.Add(75, "IsPetOverequipped")

        ' Keys 76 to 99 and 101 to 109 are absent, so OpName(76) gives "Op_76".
        OperatorNames.Add(100, "Caster")
        OperatorNames.Add(110, "FightingTarget")

        ' 999 is a real key, so OpName(999) returns this text rather than "Op_999".
        OperatorNames.Add(999, "Not Set")


        ' Functions 
        FunctionNames.Add(53002, "Hit")
        ' The keys start at 53002 and end at 53229 with gaps. For example, 53020 to 53022 are
        ' absent, so FuncName(53020) gives "Func_53020".
        FunctionNames.Add(53003, "AnimEffect")
        FunctionNames.Add(53004, "Mesh")
        FunctionNames.Add(53005, "Creation")
        FunctionNames.Add(53006, "Poison")
        FunctionNames.Add(53007, "Radius")
        FunctionNames.Add(53008, "Remove")
        FunctionNames.Add(53009, "TextEffect")
        FunctionNames.Add(53010, "VisualEffect")
        FunctionNames.Add(53011, "AudioEffect")
        FunctionNames.Add(53012, "Skill")
        FunctionNames.Add(53013, "PoisonRemove")
        FunctionNames.Add(53014, "TimedEffect")
        FunctionNames.Add(53015, "Criteria")
        FunctionNames.Add(53016, "Teleport")
        FunctionNames.Add(53017, "PlayMusic")
        FunctionNames.Add(53018, "StopMusic")
        FunctionNames.Add(53019, "UploadNano")
        FunctionNames.Add(53023, "CatMesh")
        FunctionNames.Add(53024, "Expression")
        FunctionNames.Add(53025, "Anim")
        FunctionNames.Add(53026, "Set")
        FunctionNames.Add(53027, "CreateStat")
        FunctionNames.Add(53028, "AddSkill")
        FunctionNames.Add(53029, "AddDifficulty")
        FunctionNames.Add(53030, "GfxEffect")
        FunctionNames.Add(53031, "ItemAnimEffect")
        FunctionNames.Add(53032, "SaveChar")
        FunctionNames.Add(53033, "LockSkill")
        FunctionNames.Add(53034, "DirectItemAnimEffect")
        FunctionNames.Add(53035, "HeadMesh")
        FunctionNames.Add(53036, "HairMesh")
        FunctionNames.Add(53037, "BackMesh")
        FunctionNames.Add(53038, "ShoulderMesh")
        FunctionNames.Add(53039, "Texture")
        FunctionNames.Add(53040, "StartEffect")
        FunctionNames.Add(53041, "EndEffect")
        FunctionNames.Add(53042, "WeaponEffectColor")
        FunctionNames.Add(53043, "AddShopItem")
        FunctionNames.Add(53044, "StaticText")
        FunctionNames.Add(53045, "Modify")
        FunctionNames.Add(53047, "AnimAction")
        FunctionNames.Add(53048, "Name")
        FunctionNames.Add(53049, "SpawnMonster")
        FunctionNames.Add(53050, "RemoveBuffs")
        FunctionNames.Add(53051, "CastNano")
        FunctionNames.Add(53052, "StrTexture")
        FunctionNames.Add(53053, "StrMesh")
        FunctionNames.Add(53054, "ChangeBodyMesh")
        FunctionNames.Add(53055, "AttractorMesh")
        FunctionNames.Add(53056, "Waypoint")
        FunctionNames.Add(53057, "HeadText")
        FunctionNames.Add(53058, "SetState")
        FunctionNames.Add(53059, "LineTeleport")
        FunctionNames.Add(53060, "MonsterShape")
        FunctionNames.Add(53061, "AddACGShopItem")
        FunctionNames.Add(53062, "NPCSelectTarget")
        FunctionNames.Add(53063, "SpawnMonsterACG")
        FunctionNames.Add(53064, "SpawnItemACG")
        FunctionNames.Add(53065, "AttractorEffect")
        FunctionNames.Add(53066, "TeamCastNano")
        FunctionNames.Add(53067, "ChangeActionRestriction")
        FunctionNames.Add(53068, "RestrictAction")
        FunctionNames.Add(53069, "NextHead")
        FunctionNames.Add(53070, "PrevHead")
        FunctionNames.Add(53073, "AreaHit")
        FunctionNames.Add(53074, "MakeVendorShop")
        FunctionNames.Add(53077, "NPCFightSelected")
        FunctionNames.Add(53078, "NPCSocialAnim")
        FunctionNames.Add(53079, "ChangeEffect")
        FunctionNames.Add(53080, "NPCTurnToTarget")
        FunctionNames.Add(53081, "NPCHatelistTarget")
        FunctionNames.Add(53082, "TeleportProxy")
        FunctionNames.Add(53083, "TeleportProxy")
        FunctionNames.Add(53086, "RefreshModel")
        FunctionNames.Add(53087, "AreaCastNano")
        FunctionNames.Add(53089, "CastStunNano")
        FunctionNames.Add(53090, "NPCGetTargetHatelist")
        FunctionNames.Add(53091, "NPCSetMaster")
        FunctionNames.Add(53092, "OpenBank")
        FunctionNames.Add(53095, "NPCFollowSelected")
        FunctionNames.Add(53096, "NPCMoveForward")
        FunctionNames.Add(53097, "NPCSendPlaySync")
        FunctionNames.Add(53098, "NPCTryGroupForm")
        FunctionNames.Add(53100, "EquipMonsterWeapon")
        FunctionNames.Add(53102, "NPCApplyNanoFormula")
        FunctionNames.Add(53103, "NPCSendCommand")
        FunctionNames.Add(53104, "NPCSayRubotSpeech")
        FunctionNames.Add(53105, "RemoveNanoEffects")
        FunctionNames.Add(53107, "NPCPushScript")
        FunctionNames.Add(53108, "NPCPopScript")
        FunctionNames.Add(53109, "EnterApartment")
        FunctionNames.Add(53110, "ChangeVariable")
        FunctionNames.Add(53113, "NPCStartSurrender")
        FunctionNames.Add(53114, "NPCStopSurrender")
        FunctionNames.Add(53115, "InputBox")
        FunctionNames.Add(53116, "NPCStopMoving")
        FunctionNames.Add(53117, "TauntNPC")
        FunctionNames.Add(53118, "Pacify")
        FunctionNames.Add(53119, "NPCClearSignal")
        FunctionNames.Add(53120, "NPCCallForHelp")
        FunctionNames.Add(53121, "Fear")
        FunctionNames.Add(53124, "RndSpawnItemACG")
        FunctionNames.Add(53125, "RndSpawnMonsterACG")
        FunctionNames.Add(53126, "NPCWipeHatelist")
        FunctionNames.Add(53127, "CharmNPC")
        FunctionNames.Add(53128, "Daze")
        FunctionNames.Add(53129, "NPCCreatePet")
        FunctionNames.Add(53130, "DestroyItem")
        FunctionNames.Add(53131, "NPCKillTarget")
        FunctionNames.Add(53132, "GenerateName")
        FunctionNames.Add(53133, "SetGovernmentType")
        FunctionNames.Add(53134, "Text")
        FunctionNames.Add(53137, "CreateApartment")
        FunctionNames.Add(53138, "CanFly")
        FunctionNames.Add(53139, "SetFlag")
        FunctionNames.Add(53140, "ClearFlag")
        FunctionNames.Add(53141, "ToggleFlag")
        FunctionNames.Add(53143, "NPCTeleportToSpawnPoint")
        FunctionNames.Add(53144, "GoToLastSavePoint")
        FunctionNames.Add(53145, "NPCFakeAttackOnTarget")
        FunctionNames.Add(53146, "NPCEnableDieOfBoredom")
        FunctionNames.Add(53147, "NPCHatelistTargetAggroers")
        FunctionNames.Add(53148, "NPCDisableMovement")
        FunctionNames.Add(53149, "AreaTrigger")
        FunctionNames.Add(53154, "SummonPlayer")
        FunctionNames.Add(53155, "SummonTeamMates")
        FunctionNames.Add(53159, "RemoteAreaTrigger")
        FunctionNames.Add(53160, "Clone")
        FunctionNames.Add(53161, "NPCCloneTarget")
        FunctionNames.Add(53162, "ModifyResistance")
        FunctionNames.Add(53163, "NPCSummonEnemy")
        FunctionNames.Add(53164, "SaveHere")
        FunctionNames.Add(53165, "ProxyTeleport_WithPetHandling")
        FunctionNames.Add(53166, "ComboNameGen")
        FunctionNames.Add(53167, "SpawnPetACG")
        FunctionNames.Add(53168, "OpenNPCDialog")
        FunctionNames.Add(53169, "CloseNPCDialog")
        FunctionNames.Add(53170, "NPCEnableGroundToAirCombat")
        FunctionNames.Add(53171, "NPCSetStuckDetectScheme")
        FunctionNames.Add(53172, "NPCEnablePvpRules")
        FunctionNames.Add(53173, "LandControlCreate")
        FunctionNames.Add(53174, "RemoveTrigger")
        FunctionNames.Add(53175, "ScalingModify")
        FunctionNames.Add(53176, "OrganizationGrid")
        FunctionNames.Add(53177, "ReduceDuration")
        FunctionNames.Add(53178, "DisableDefenseShield")
        FunctionNames.Add(53179, "NPCToggleFightModeRegenRate")
        FunctionNames.Add(53180, "Tracer")
        FunctionNames.Add(53181, "SummonPets")
        FunctionNames.Add(53182, "AddAction")
        FunctionNames.Add(53183, "NPCToggleFov")
        FunctionNames.Add(53184, "ModifyPercentage")
        FunctionNames.Add(53185, "DrainHit")
        FunctionNames.Add(53187, "LockPerk")
        FunctionNames.Add(53188, "DialogFeedback")
        FunctionNames.Add(53189, "Faction")
        FunctionNames.Add(53190, "NPCSetSneakMode")
        FunctionNames.Add(53191, "NPCMovementAction")
        FunctionNames.Add(53192, "SpawnMonsterACGRot")
        FunctionNames.Add(53193, "PolymorphAttack")
        FunctionNames.Add(53194, "NPCUseSpecialAttackItem")
        FunctionNames.Add(53195, "NPCFreezeHatelist")
        FunctionNames.Add(53196, "SpecialHit")
        FunctionNames.Add(53197, "NPCSetConfigStats")
        FunctionNames.Add(53198, "NPCSetMoveToTarget")
        FunctionNames.Add(53199, "NPCSetWanderingMode")
        FunctionNames.Add(53201, "RemoveNano")
        FunctionNames.Add(53203, "NPCUniquePlayersInHatelist")
        FunctionNames.Add(53204, "AttractorGfxEffect")
        FunctionNames.Add(53206, "CastNanoIfPossible")
        FunctionNames.Add(53208, "SetAnchor")
        FunctionNames.Add(53209, "RecallToAnchor")
        FunctionNames.Add(53210, "Talk")
        FunctionNames.Add(53211, "SetScriptConfig")
        FunctionNames.Add(53212, "CastNanoIfPossibleOnFightTarget")
        FunctionNames.Add(53213, "ControlHate")
        FunctionNames.Add(53214, "NPCSendPetStatus")
        FunctionNames.Add(53215, "NPCCastNanoIfPossible")
        FunctionNames.Add(53216, "NPCCastNanoIfPossibleOnFightTarget")
        FunctionNames.Add(53217, "NPCTargetHasItem")
        FunctionNames.Add(53218, "CityHouseEnter")
        FunctionNames.Add(53219, "NPCStopPetDuel")
        FunctionNames.Add(53220, "SpawnNPCDelayed")
        FunctionNames.Add(53221, "RunScript")
        FunctionNames.Add(53222, "AddBattlestationQueue")
        FunctionNames.Add(53223, "RegisterControlPoint")
        FunctionNames.Add(53224, "AddDefProc")
        FunctionNames.Add(53225, "DestroyAllHumans")
        FunctionNames.Add(53226, "SpawnQuest")
        FunctionNames.Add(53227, "AddOffProc")
        FunctionNames.Add(53228, "PlayfieldNano")
        FunctionNames.Add(53229, "SolveQuest")

        ' Attribute names
        AttributeNames.Add(0, "Flags")                     'Default 0
        ' These strings are the keys of AttributeNums after New finishes. Renaming an entry
        ' changes both what AttributeName returns and what AttributeNum accepts.
        AttributeNames.Add(1, "MaxHealth")                  'Default 0
        AttributeNames.Add(2, "Mass")                      'Default 0
        AttributeNames.Add(3, "AttackSpeed")               'Default 0
        ' Attribute 4 has its values named through BreedNames in AttributeValue.
        AttributeNames.Add(4, "Breed")                     'Default 0
        AttributeNames.Add(5, "Clan")                      'Default 0
        AttributeNames.Add(6, "Team")                      'Default 0
        AttributeNames.Add(7, "State")                     'Default 0
        AttributeNames.Add(8, "TimeExist")                  'Default 0
        AttributeNames.Add(9, "MapFlags")                  'Default 0
        AttributeNames.Add(10, "ProfessionLevel")           'Default 0
        AttributeNames.Add(11, "PreviousHealth")            'Default 0
        AttributeNames.Add(12, "Mesh")                      'Default 0
        AttributeNames.Add(13, "Anim")                      'Default 0
        AttributeNames.Add(14, "Name")                     'Default 0
        AttributeNames.Add(15, "Info")
        AttributeNames.Add(16, "Strength")
        AttributeNames.Add(17, "Agility")
        AttributeNames.Add(18, "Stamina")
        AttributeNames.Add(19, "Intelligence")
        AttributeNames.Add(20, "Sense")
        AttributeNames.Add(21, "Psychic")
        AttributeNames.Add(22, "AMS")
        AttributeNames.Add(23, "StaticInstance")           'Default 0
        AttributeNames.Add(24, "MaxMass")                  'Default 0
        AttributeNames.Add(25, "StaticType")               'Default 0
        AttributeNames.Add(26, "Energy")                    'Default 0
        AttributeNames.Add(27, "Health")                    'Default 0
        AttributeNames.Add(28, "Height")                    'Default 0
        AttributeNames.Add(29, "DMS")
        AttributeNames.Add(30, "Can")
        AttributeNames.Add(31, "Face")                      'Default 0
        AttributeNames.Add(32, "HairMesh")
        ' Attribute 33 has its values named through SideNames. TeamSide at 213 shares that table.
        AttributeNames.Add(33, "Side")
        AttributeNames.Add(34, "DeadTimer")
        AttributeNames.Add(35, "AccessCount")               'Default 0
        AttributeNames.Add(36, "AttackCount")               'Default 0
        AttributeNames.Add(37, "TitleLevel")
        AttributeNames.Add(38, "BackMesh")                  'Default 0
        AttributeNames.Add(39, "ShoulderMesh")              'Default 0
        AttributeNames.Add(40, "AlienXP")
        AttributeNames.Add(41, "FabricType")                'Default 0
        AttributeNames.Add(42, "CATMesh")                   'Default 0
        AttributeNames.Add(43, "ParentType")                'Default 0
        AttributeNames.Add(44, "ParentInstance")
        AttributeNames.Add(45, "BeltSlots")                 'Default 0    Contains a Room and a Structure-slot
        AttributeNames.Add(46, "BandolierSlots")            'Default 0
        ' Attribute 47 has its values named through FatnessNames.
        AttributeNames.Add(47, "Fatness")                  'Default 0
        AttributeNames.Add(48, "ClanLevel")                  'Default 0
        AttributeNames.Add(49, "InsuranceTime")             'Default 0
        AttributeNames.Add(51, "AggDef")                    'Default 0
        AttributeNames.Add(52, "XP")                        'Default 0
        AttributeNames.Add(53, "IP")                        'Default 0
        ' The Replace chain in AttributeName matches this exact text to return "Level". If the
        ' text changes here, AttributeName returns the full new text instead.
        AttributeNames.Add(54, "Level/NCUCost")                   'Default 0
        AttributeNames.Add(55, "InventoryId")               'Default 0
        AttributeNames.Add(56, "TimeSinceCreation")         'Default 0
        AttributeNames.Add(57, "LastXP")
        AttributeNames.Add(58, "Age")                       'Default 0
        ' Attribute 59 has its values named through GenderNames, and VisualSex at 369 shares that
        ' table.
        AttributeNames.Add(59, "Sex")                      'Default 0
        ' Attribute 60 has its values named through ProfessionNames, and VisualProfession at 368
        ' shares that table.
        AttributeNames.Add(60, "Profession")                       'Default 0
        AttributeNames.Add(61, "Cash")                   'Default 0
        ' AttributeName matches this exact text to return "ClanTokens", so any edit here must also
        ' change the Replace chain.
        AttributeNames.Add(62, "Alignment/ClanTokens")
        AttributeNames.Add(63, "Attitude")                  'Default 0
        AttributeNames.Add(64, "HeadMesh")
        AttributeNames.Add(65, "HairTexture")
        AttributeNames.Add(67, "HairColourRGB")
        AttributeNames.Add(68, "NumConstructedQuest")       'Default 0
        AttributeNames.Add(69, "MaxConstructedQuest")       'Default 0
        AttributeNames.Add(70, "SpeedPenalty")
        AttributeNames.Add(72, "ItemType")                       'Default 0
        AttributeNames.Add(73, "RepairDifficulty")                            'Default 0
        AttributeNames.Add(74, "Value")                             'Default 0
        ' AttributeName matches this exact text to return "OmniTokens", so any edit here must also
        ' change the Replace chain.
        AttributeNames.Add(75, "Strain/OmniTokens")
        ' Attribute 76 has its values named through EquipmentPageNames.
        AttributeNames.Add(76, "EquipmentPage")                            'Default 0
        AttributeNames.Add(77, "RepairSkill")
        AttributeNames.Add(78, "CurrentMass")
        AttributeNames.Add(79, "Icon")
        AttributeNames.Add(80, "PrimaryItemType")
        AttributeNames.Add(81, "PrimaryItemInstance")
        AttributeNames.Add(82, "SecondaryItemType")
        AttributeNames.Add(83, "SecondaryItemInstance")
        AttributeNames.Add(84, "UserType")
        AttributeNames.Add(85, "UserInstance")
        AttributeNames.Add(86, "AreaType")
        AttributeNames.Add(87, "AreaInstance")
        AttributeNames.Add(88, "DefaultPos")
        AttributeNames.Add(89, "Race")
        AttributeNames.Add(90, "ProjectileAC")
        AttributeNames.Add(91, "MeleeAC")
        AttributeNames.Add(92, "EnergyAC")
        AttributeNames.Add(93, "ChemicalAC")
        AttributeNames.Add(94, "RadiationAC")
        AttributeNames.Add(95, "ColdAC")
        AttributeNames.Add(96, "PoisonAC")
        AttributeNames.Add(97, "FireAC")
        AttributeNames.Add(98, "StateAction")
        AttributeNames.Add(99, "ItemAnim")
        AttributeNames.Add(100, "MartialArts")
        AttributeNames.Add(101, "MultiMelee")
        AttributeNames.Add(102, "1hBlunt")
        AttributeNames.Add(103, "1hEdged")
        AttributeNames.Add(104, "MeleeEnergy")
        AttributeNames.Add(105, "2hEdged")
        AttributeNames.Add(106, "Piercing")
        AttributeNames.Add(107, "2hBlunt")
        AttributeNames.Add(108, "SharpObject")
        AttributeNames.Add(109, "Grenade")
        AttributeNames.Add(110, "HeavyWeapons")
        AttributeNames.Add(111, "Bow")
        AttributeNames.Add(112, "Pistol")
        AttributeNames.Add(113, "Rifle")
        ' This name contains a slash, but it is not one of the three texts AttributeName replaces,
        ' so it is returned whole, and AttributeNum needs "MG/SMG".
        AttributeNames.Add(114, "MG/SMG")
        AttributeNames.Add(115, "Shotgun")
        AttributeNames.Add(116, "AssaultRifle")
        AttributeNames.Add(117, "VehicleWater")
        ' The trailing period is part of the name, so AttributeNum("MeleeInit") gives -1 and only
        ' "MeleeInit." returns 118.
        AttributeNames.Add(118, "MeleeInit.")
        AttributeNames.Add(119, "RangedInit.")
        AttributeNames.Add(120, "PhysicalInit.")
        AttributeNames.Add(121, "BowSpecialAttack")
        AttributeNames.Add(122, "SensoryImprovement")
        AttributeNames.Add(123, "FirstAid")
        AttributeNames.Add(124, "Treatment")
        AttributeNames.Add(125, "MechanicalEngineering")
        AttributeNames.Add(126, "ElectricalEngineering")
        AttributeNames.Add(127, "MaterialMetamorphosis")
        AttributeNames.Add(128, "BiologicalMetamorphosis")
        AttributeNames.Add(129, "PsychologicalModification")
        AttributeNames.Add(130, "MaterialCreation")
        AttributeNames.Add(131, "SpaceTime")
        AttributeNames.Add(132, "NanoPool")
        AttributeNames.Add(133, "RangedEnergy")
        AttributeNames.Add(134, "MultiRanged")
        AttributeNames.Add(135, "TrapDisarm")
        AttributeNames.Add(136, "Perception")
        AttributeNames.Add(137, "Adventuring")
        AttributeNames.Add(138, "Swimming")
        AttributeNames.Add(139, "VehicleAir")
        AttributeNames.Add(140, "MapNavigation")
        AttributeNames.Add(141, "Tutoring")
        AttributeNames.Add(142, "Brawl")
        AttributeNames.Add(143, "Riposte")
        AttributeNames.Add(144, "Dimach")
        AttributeNames.Add(145, "Parry")
        AttributeNames.Add(146, "SneakAttack")
        AttributeNames.Add(147, "FastAttack")
        AttributeNames.Add(148, "Burst")
        ' The period is part of the stored name, so AttributeNum must be given "NanoC.Init"
        ' exactly.
        AttributeNames.Add(149, "NanoC.Init")
        AttributeNames.Add(150, "FlingShot")
        AttributeNames.Add(151, "AimedShot")
        AttributeNames.Add(152, "BodyDevelopment")
        AttributeNames.Add(153, "DuckExp")
        AttributeNames.Add(154, "DodgeRanged")
        AttributeNames.Add(155, "EvadeClsC")
        AttributeNames.Add(156, "RunSpeed")
        AttributeNames.Add(157, "QuantumFT")
        AttributeNames.Add(158, "WeaponSmithing")
        AttributeNames.Add(159, "Pharmaceuticals")
        AttributeNames.Add(160, "NanoProgramming")
        AttributeNames.Add(161, "ComputerLiteracy")
        AttributeNames.Add(162, "Psychology")
        AttributeNames.Add(163, "Chemistry")
        AttributeNames.Add(164, "Concealment")
        AttributeNames.Add(165, "BreakingEntry")
        AttributeNames.Add(166, "VehicleGround")
        AttributeNames.Add(167, "FullAuto")
        AttributeNames.Add(168, "NanoResist")
        AttributeNames.Add(169, "AlienLevel")
        AttributeNames.Add(170, "HealthChangeBest")
        AttributeNames.Add(171, "HealthChangeWorst")  'Default 0
        AttributeNames.Add(172, "HealthChange")  'Default 0
        AttributeNames.Add(177, "MoreFlags")  'Default 0
        AttributeNames.Add(178, "AlienNextXP")  'Default 0
        AttributeNames.Add(179, "NPCFlags")  'Default 0
        AttributeNames.Add(180, "CurrentNCU")
        AttributeNames.Add(181, "MaxNCU")
        AttributeNames.Add(182, "Specialization")
        AttributeNames.Add(183, "EffectIcon")
        AttributeNames.Add(184, "BuildingType")
        AttributeNames.Add(185, "BuildingInstance")
        AttributeNames.Add(186, "CardOwnerType")
        ' The trailing spaces are part of this name, and AttributeNum only finds it with them.
        AttributeNames.Add(187, "CardOwnerInstance  ")
        AttributeNames.Add(188, "BuildingComplexInst")
        AttributeNames.Add(189, "ExitInstance")
        AttributeNames.Add(190, "NextDoorInBuilding")
        AttributeNames.Add(191, "LastConcretePlayfieldInstance")
        AttributeNames.Add(192, "ExtenalPlayfieldInstance")
        AttributeNames.Add(193, "ExtenalDoorInstance")
        AttributeNames.Add(194, "InPlay")  'Default 0
        AttributeNames.Add(195, "AccessKey")
        AttributeNames.Add(196, "ConflictReputation")
        AttributeNames.Add(197, "OrientationMode")
        AttributeNames.Add(198, "SessionTime")
        AttributeNames.Add(199, "RP")
        AttributeNames.Add(200, "Conformity")
        AttributeNames.Add(201, "Aggressiveness")
        AttributeNames.Add(202, "Stability")
        AttributeNames.Add(203, "Extroverty")
        AttributeNames.Add(204, "Taunt")
        AttributeNames.Add(205, "ReflectProjectileAC")
        AttributeNames.Add(206, "ReflectMeleeAC")
        AttributeNames.Add(207, "ReflectEnergyAC")
        AttributeNames.Add(208, "ReflectChemicalAC")
        AttributeNames.Add(209, "WeaponMesh")   'Default 0
        AttributeNames.Add(210, "RechargeDelay")    'Default 0
        AttributeNames.Add(211, "EquipDelay")    'Default 0
        AttributeNames.Add(212, "MaxEnergy")                  'Default 0
        ' Attribute 213 shares SideNames with Side at 33, so a value of 2 gives "Omni" for either
        ' attribute.
        AttributeNames.Add(213, "TeamSide")                  'Default 0
        AttributeNames.Add(214, "CurrentNano")               'Default 0
        AttributeNames.Add(215, "GmLevel")               'Default 0
        AttributeNames.Add(216, "ReflectRadiationAC")
        AttributeNames.Add(217, "ReflectColdAC")
        AttributeNames.Add(218, "ReflectNanoAC")
        AttributeNames.Add(219, "ReflectFireAC")
        AttributeNames.Add(220, "CurrBodyLocation")                  'Default 0
        AttributeNames.Add(221, "MaxNanoEnergy")               'Default 0
        AttributeNames.Add(222, "AccumulatedDamage")               'Default 0
        AttributeNames.Add(223, "CanChangeClothes")               'Default 0
        ' Attribute 224 is the only attribute whose value AttributeValue splits into bits, naming
        ' each set bit through FeatureNames.
        AttributeNames.Add(224, "Features")
        AttributeNames.Add(225, "ReflectPoisonAC")
        AttributeNames.Add(226, "ShieldProjectileAC")
        AttributeNames.Add(227, "ShieldMeleeAC")
        AttributeNames.Add(228, "ShieldEnergyAC")
        AttributeNames.Add(229, "ShieldChemicalAC")
        AttributeNames.Add(230, "ShieldRadiationAC")
        AttributeNames.Add(231, "ShieldColdAC")
        AttributeNames.Add(232, "ShieldNanoAC")
        AttributeNames.Add(233, "ShieldFireAC")
        AttributeNames.Add(234, "ShieldPoisonAC")
        AttributeNames.Add(235, "BerserkMode")
        AttributeNames.Add(236, "InsurancePercentage")
        AttributeNames.Add(237, "ChangeSideCount")  'Default 0   '"Number of times switched to the other side"
        AttributeNames.Add(238, "AbsorbProjectileAC")
        AttributeNames.Add(239, "AbsorbMeleeAC")
        AttributeNames.Add(240, "AbsorbEnergyAC")
        AttributeNames.Add(241, "AbsorbChemicalAC")
        AttributeNames.Add(242, "AbsorbRadiationAC")
        AttributeNames.Add(243, "AbsorbColdAC")
        AttributeNames.Add(244, "AbsorbFireAC")
        AttributeNames.Add(245, "AbsorbPoisonAC")
        AttributeNames.Add(246, "AbsorbNanoAC")
        AttributeNames.Add(247, "TemporarySkillReduction")  'Default 0
        AttributeNames.Add(248, "BirthDate")  'Default 0
        AttributeNames.Add(249, "LastSaved")  'Default 0
        AttributeNames.Add(250, "SoundVolume")  'Default 0
        ' Attribute 251 has its values phrased through PetCounterNames. A value such as 7002 gives
        ' "Has At Most 1 Mindcontrolled Pets".
        AttributeNames.Add(251, "Pets")  'Default 0
        AttributeNames.Add(252, "MetersWalked")  'Default 0
        AttributeNames.Add(253, "QuestLevelsSolved")  'Default 0
        AttributeNames.Add(254, "MonsterLevelsKilled")  'Default 0
        AttributeNames.Add(255, "PvPLevelsKilled")  'Default 0
        AttributeNames.Add(256, "MissionBits")  'Default 0
        ' Same name as 256, so AttributeNum returns only one of the two numbers.
        AttributeNames.Add(257, "MissionBits")  'Default 0
        AttributeNames.Add(260, "ClanHierarchy")  'Default 0
        AttributeNames.Add(261, "QuestStat")  'Default 0
        AttributeNames.Add(262, "ClientActivated")
        AttributeNames.Add(263, "PersonalResearchLevel")
        AttributeNames.Add(264, "GlobalResearchLevel")
        AttributeNames.Add(265, "PersonalResearchGoal")
        AttributeNames.Add(266, "GlobalResearchGoal")
        AttributeNames.Add(267, "TurnSpeed")
        AttributeNames.Add(268, "LiquidType")
        AttributeNames.Add(269, "GatherSound")
        AttributeNames.Add(270, "CastSound")
        AttributeNames.Add(271, "TravelSound")
        AttributeNames.Add(272, "HitSound")
        AttributeNames.Add(273, "SecondaryItemTemplate")
        AttributeNames.Add(274, "EquippedWeapons")
        AttributeNames.Add(275, "XPKillRange")
        AttributeNames.Add(276, "AddAllOff")
        AttributeNames.Add(277, "AddAllDef")
        AttributeNames.Add(278, "ProjectileDamageModifier")
        AttributeNames.Add(279, "MeleeDamageModifier")
        AttributeNames.Add(280, "EnergyDamageModifier")
        AttributeNames.Add(281, "ChemicalDamageModifier")
        AttributeNames.Add(282, "RadiationDamageModifier")
        AttributeNames.Add(283, "ItemHateValue")
        AttributeNames.Add(284, "CriticalBonus")
        AttributeNames.Add(285, "MaxDamage")
        AttributeNames.Add(286, "MinDamage")
        AttributeNames.Add(287, "AttackRange")
        AttributeNames.Add(288, "HateValueModifier")
        AttributeNames.Add(289, "TrapDifficulty")
        AttributeNames.Add(290, "StatOne")
        AttributeNames.Add(291, "NumAttackEffects")
        AttributeNames.Add(292, "DefaultAttackType")
        AttributeNames.Add(293, "ItemSkill")
        AttributeNames.Add(294, "AttackDelay")
        AttributeNames.Add(295, "ItemOpposedSkill")
        AttributeNames.Add(296, "ItemSIS")
        ' The stored name contains a space, so AttributeNum needs "Interaction radius" with the
        ' space and in this case.
        AttributeNames.Add(297, "Interaction radius")
        AttributeNames.Add(298, "Slot")
        AttributeNames.Add(299, "LockDifficulty")
        AttributeNames.Add(300, "Members")
        AttributeNames.Add(301, "MinMembers")
        AttributeNames.Add(302, "ClanPrice")
        AttributeNames.Add(303, "ClanUpkeep")
        AttributeNames.Add(304, "ClanType")
        AttributeNames.Add(305, "ClanInstance")
        AttributeNames.Add(306, "VoteCount")
        AttributeNames.Add(307, "MemberType")
        AttributeNames.Add(308, "MemberInstance")
        AttributeNames.Add(309, "GlobalClanType")
        AttributeNames.Add(310, "GlobalClanInstance")
        AttributeNames.Add(311, "ColdDamageModifier")
        AttributeNames.Add(312, "ClanUpkeepInterval")
        AttributeNames.Add(313, "TimeSinceUpkeep")
        AttributeNames.Add(314, "ClanFinalized")
        AttributeNames.Add(315, "NanoDamageModifier")
        AttributeNames.Add(316, "FireDamageModifier")
        AttributeNames.Add(317, "PoisonDamageModifier")
        AttributeNames.Add(318, "NPCostModifier")
        AttributeNames.Add(319, "XPModifier")
        AttributeNames.Add(320, "BreedLimit")
        AttributeNames.Add(321, "GenderLimit")
        AttributeNames.Add(322, "LevelLimit")
        AttributeNames.Add(323, "PlayerKilling")
        AttributeNames.Add(324, "TeamAllowed")
        AttributeNames.Add(325, "WeaponDisallowedType")
        AttributeNames.Add(326, "WeaponDisallowedInstance")
        AttributeNames.Add(327, "Taboo")
        AttributeNames.Add(328, "Compulsion")
        AttributeNames.Add(329, "SkillDisabled")
        AttributeNames.Add(330, "ClanItemType")
        AttributeNames.Add(331, "ClanItemInstance")
        AttributeNames.Add(332, "DebuffFormula")
        AttributeNames.Add(333, "PvP_Rating")
        AttributeNames.Add(334, "SavedXP")
        ' Attribute 339 is one of the three attributes whose value AttributeValue shows as another
        ' attribute's name.
        AttributeNames.Add(339, "DamageType")
        AttributeNames.Add(340, "BrainType")
        AttributeNames.Add(341, "XPBonus")
        AttributeNames.Add(342, "HealInterval")
        AttributeNames.Add(343, "HealDelta")
        AttributeNames.Add(344, "MonsterTexture")
        AttributeNames.Add(345, "HasAlwaysLootable")
        AttributeNames.Add(350, "NextXP")  'Default 0
        AttributeNames.Add(352, "SISCap")  'Default 0
        AttributeNames.Add(353, "AnimSet")  'Default 0
        AttributeNames.Add(354, "AttackType")  'Default 0
        AttributeNames.Add(355, "NanoFocusLevel")  'Default 0
        AttributeNames.Add(359, "MonsterData")  'Default 0
        AttributeNames.Add(360, "Scale")  'Default 0
        AttributeNames.Add(361, "HitEffectType")  'Default 0
        AttributeNames.Add(362, "ResurrectDest") 'Default 0
        AttributeNames.Add(363, "NanoInterval")  'Default 0
        AttributeNames.Add(364, "NanoDelta")  'Default 0
        AttributeNames.Add(365, "ReclaimItem")  'Default 0
        AttributeNames.Add(366, "GatherEffectType")  'Default 0
        ' VisualBreed, VisualProfession and VisualSex (367 to 369) share their value tables with
        ' Breed, Profession and Sex (4, 60 and 59).
        AttributeNames.Add(367, "VisualBreed")  'Default 0
        AttributeNames.Add(368, "VisualProfession")  'Default 0
        AttributeNames.Add(369, "VisualSex")  'Default 0
        AttributeNames.Add(370, "RitualTargetInst")  'Default 0
        AttributeNames.Add(371, "SkillTimeOnSelectedTarget")  'Default 0
        AttributeNames.Add(372, "LastSaveXP")  'Default 0
        AttributeNames.Add(373, "ExtendedTime")  'Default 0
        AttributeNames.Add(374, "BurstRecharge")  'Default 0
        AttributeNames.Add(375, "FullAutoRecharge")  'Default 0
        AttributeNames.Add(376, "GatherAbstractAnim")  'Default 0
        AttributeNames.Add(377, "CastTargetAbstractAnim")  'Default 0
        AttributeNames.Add(378, "CastSelfAbstractAnim")  'Default 0
        AttributeNames.Add(379, "CriticalIncrease")  'Default 0
        AttributeNames.Add(380, "WeaponRange")  'Default 0
        AttributeNames.Add(381, "NanoRange")  'Default 0
        AttributeNames.Add(382, "SkillLockModifier")  'Default 0
        AttributeNames.Add(383, "InterruptModifier")  'Default 0
        AttributeNames.Add(384, "ACGEntranceStyles")  'Default 0
        AttributeNames.Add(385, "ChanceOfBreakOnSpellAttack")
        AttributeNames.Add(386, "ChanceOfBreakOnDebuff")
        AttributeNames.Add(387, "DieAnim")
        AttributeNames.Add(388, "TowerType")
        AttributeNames.Add(389, "Expansion")
        AttributeNames.Add(390, "LowresMesh")
        AttributeNames.Add(391, "CritialResistance")
        AttributeNames.Add(397, "SelectedTargetType")
        AttributeNames.Add(398, "Corpse_Hash")
        AttributeNames.Add(399, "AmmoName")
        AttributeNames.Add(400, "Rotation")
        AttributeNames.Add(401, "CATAnim")
        AttributeNames.Add(402, "CATAnimFlags")
        AttributeNames.Add(403, "DisplayCATAnim")
        AttributeNames.Add(404, "DisplayCATMesh")

        ' Its values are rendered through SchoolNames in AttributeValue.
        AttributeNames.Add(405, "School")
        AttributeNames.Add(407, "NanoPoints")
        AttributeNames.Add(408, "TrainSkill")
        AttributeNames.Add(409, "TrainSkillCost")

        AttributeNames.Add(410, "IsFightingMe")
        AttributeNames.Add(412, "MultipleCount")
        AttributeNames.Add(413, "EffectType")
        AttributeNames.Add(414, "ImpactEffectType")
        AttributeNames.Add(415, "CorpseType")
        AttributeNames.Add(416, "CorpseInstance")
        AttributeNames.Add(417, "CorpseAnimKey")
        AttributeNames.Add(418, "UnarmedTemplateInstance")
        AttributeNames.Add(419, "TracerEffectType")
        AttributeNames.Add(420, "AmmoType")
        AttributeNames.Add(421, "CharRadius")
        AttributeNames.Add(422, "ChanceOfUse")
        AttributeNames.Add(423, "CurrentState")
        AttributeNames.Add(424, "ArmourType")
        AttributeNames.Add(425, "RestModifier")
        AttributeNames.Add(426, "BuyModifier")
        AttributeNames.Add(427, "SellModifier")
        AttributeNames.Add(428, "CastEffectType")
        AttributeNames.Add(429, "NPCBrainState")
        AttributeNames.Add(430, "WaitState")
        AttributeNames.Add(431, "SelectedTarget")
        AttributeNames.Add(432, "ErrorCode")
        AttributeNames.Add(433, "OwnerInstance")

        AttributeNames.Add(434, "CharState")
        AttributeNames.Add(435, "ReadOnly")
        ' Same name as 339, so AttributeNum returns only one of the two numbers.
        AttributeNames.Add(436, "DamageType")
        AttributeNames.Add(437, "CollideCheckInterval")
        AttributeNames.Add(438, "PlayfieldType")
        AttributeNames.Add(439, "NPCCommand")
        ' Attribute 440 has its value shown as an attribute name, like 339 and 436. For example, a
        ' value of 118 gives "MeleeInit." with its period.
        AttributeNames.Add(440, "InitiativeType")
        AttributeNames.Add(441, "CharTmp1")
        AttributeNames.Add(442, "CharTmp2")
        AttributeNames.Add(443, "CharTmp3")
        AttributeNames.Add(444, "CharTmp4")
        AttributeNames.Add(445, "NPCCommandArg")
        AttributeNames.Add(446, "NameTemplate")
        AttributeNames.Add(447, "DesiredTargetDistance")
        AttributeNames.Add(448, "VicinityRange")
        AttributeNames.Add(449, "NPCIsSurrendering")
        AttributeNames.Add(450, "StateMachine")
        AttributeNames.Add(451, "NPCSurrenderInstance")
        AttributeNames.Add(452, "NPCHasPatrolList")
        AttributeNames.Add(453, "NPCVicinityChars")
        AttributeNames.Add(454, "ProximityRangeOutdoors")
        AttributeNames.Add(455, "NPCFamily")
        AttributeNames.Add(456, "CommandRange")
        AttributeNames.Add(457, "NPCHatelistSize")
        AttributeNames.Add(458, "NPCNumPets")

        AttributeNames.Add(460, "EffectRed")
        AttributeNames.Add(461, "EffectGreen")
        AttributeNames.Add(462, "EffectBlue")
        AttributeNames.Add(464, "DurationModifier")
        AttributeNames.Add(465, "NPCCryForHelpRange")

        AttributeNames.Add(467, "PetReq1")
        AttributeNames.Add(468, "PetReq2")
        AttributeNames.Add(469, "PetReq3")

        ' Attribute 470 has its values named through MapOptionNames, one key per whole value.
        AttributeNames.Add(470, "MapOptions")
        ' Attribute 471 has its values named through MapsANames, one key per whole value.
        AttributeNames.Add(471, "MapsA")
        ' Its values are rendered through MapsBNames. 585 and 586 have no value table and show as
        ' numbers.
        AttributeNames.Add(472, "MapsB")

        AttributeNames.Add(473, "FixtureFlags")
        AttributeNames.Add(474, "FallDamage")
        AttributeNames.Add(475, "MaxReflectedProjectileDmg")
        AttributeNames.Add(476, "MaxReflectedMeleeDmg")
        AttributeNames.Add(477, "MaxReflectedEnergyDmg")
        AttributeNames.Add(478, "MaxReflectedChemicalDmg")
        AttributeNames.Add(479, "MaxReflectedRadiationDmg")
        AttributeNames.Add(480, "MaxReflectedColdDmg")
        AttributeNames.Add(481, "MaxReflectedNanoDmg")
        AttributeNames.Add(482, "MaxReflectedFireDmg")
        AttributeNames.Add(483, "MaxReflectedPoisonDmg")

        AttributeNames.Add(484, "ProximityRangeIndoors")
        AttributeNames.Add(485, "PetReqVal1")
        AttributeNames.Add(486, "PetReqVal2")
        AttributeNames.Add(487, "PetReqVal3")
        AttributeNames.Add(488, "TargetFacing")
        AttributeNames.Add(489, "Backstab")

        AttributeNames.Add(490, "OriginatorType")
        AttributeNames.Add(491, "QuestInstance")

        AttributeNames.Add(500, "AnimPos")
        AttributeNames.Add(501, "AnimPlay")
        AttributeNames.Add(502, "AnimSpeed")

        AttributeNames.Add(511, "Tower_NPCHash")
        AttributeNames.Add(512, "PetType")
        AttributeNames.Add(513, "OnTowerCreation")
        AttributeNames.Add(514, "OwnedTowers")
        AttributeNames.Add(515, "TowerInstance")
        AttributeNames.Add(516, "AttackShield")
        AttributeNames.Add(517, "SpecialAttackShield")
        AttributeNames.Add(518, "NPCVicinityPlayers")

        AttributeNames.Add(520, "Rnd")
        AttributeNames.Add(521, "SocialStatus")
        AttributeNames.Add(522, "LastRnd")

        AttributeNames.Add(523, "AttackDelayCap")
        AttributeNames.Add(524, "RechargeDelayCap")
        AttributeNames.Add(525, "PercentRemainingHealth")
        AttributeNames.Add(526, "PercentRemainingNano")
        AttributeNames.Add(527, "TargetDistance")
        AttributeNames.Add(528, "TeamCloseness")

        AttributeNames.Add(531, "ExpansionPlayfield")

        AttributeNames.Add(532, "ShadowBreed")
        AttributeNames.Add(534, "DudChance")
        AttributeNames.Add(535, "HealMultiplier")
        AttributeNames.Add(536, "NanoDamageMultiplier")
        AttributeNames.Add(537, "NanoVulnerability")
        AttributeNames.Add(538, "AMSCap")
        AttributeNames.Add(539, "ProcInitiative1")
        AttributeNames.Add(540, "ProcInitiative2")
        AttributeNames.Add(541, "ProcInitiative3")
        AttributeNames.Add(542, "ProcInitiative4")
        AttributeNames.Add(543, "FactionModifier")

        'For how many lines the stacking line have
        'Default value will be 1, specified value used in calcs 
        AttributeNames.Add(546, "StackingLine2")
        AttributeNames.Add(547, "StackingLine3")
        AttributeNames.Add(548, "StackingLine4")
        AttributeNames.Add(549, "StackingLine5")
        AttributeNames.Add(550, "StackingLine6")

        'This can be used for other stuff aswell but will be used the his stackorder I beleive.
        AttributeNames.Add(551, "StackingOrder")

        AttributeNames.Add(552, "ProcNano1")
        AttributeNames.Add(553, "ProcNano2")
        AttributeNames.Add(554, "ProcNano3")
        AttributeNames.Add(555, "ProcNano4")
        AttributeNames.Add(556, "ProcChance1")
        AttributeNames.Add(557, "ProcChance2")
        AttributeNames.Add(558, "ProcChance3")
        AttributeNames.Add(559, "ProcChance4")

        AttributeNames.Add(560, "OTArmedForces")
        AttributeNames.Add(561, "ClanSentinels")
        AttributeNames.Add(562, "OTMed")
        AttributeNames.Add(563, "ClanGaia")
        AttributeNames.Add(564, "OTTrans")
        AttributeNames.Add(565, "ClanVanguards")
        AttributeNames.Add(566, "GOS")
        AttributeNames.Add(567, "OTFollowers")
        AttributeNames.Add(568, "OTOperator")
        AttributeNames.Add(569, "OTUnredeemed")
        AttributeNames.Add(570, "ClanDevoted")
        AttributeNames.Add(571, "ClanConserver")
        AttributeNames.Add(572, "ClanRedeemed")

        AttributeNames.Add(573, "SK")
        AttributeNames.Add(574, "LastSK")
        AttributeNames.Add(575, "NextSK")
        AttributeNames.Add(576, "PlayerOptions")
        AttributeNames.Add(577, "LastPerkResetTime")
        AttributeNames.Add(578, "CurrentTime")
        AttributeNames.Add(579, "ShadowBreedTemplate")
        AttributeNames.Add(580, "NPCVicinityFamily")
        AttributeNames.Add(581, "NPCScriptAMSScale")
        AttributeNames.Add(582, "ApartmentsAllowed")
        AttributeNames.Add(583, "ApartmentsOwned")
        AttributeNames.Add(584, "ApartmentAccessCard")
        AttributeNames.Add(585, "MapsC")
        AttributeNames.Add(586, "MapsD")

        AttributeNames.Add(587, "NumberOfTeamMembers")
        AttributeNames.Add(588, "ActionCategory")
        AttributeNames.Add(589, "PlayfieldProxy")
        AttributeNames.Add(592, "UnsavedXP")
        AttributeNames.Add(593, "RegainXPPercentage")
        AttributeNames.Add(598, "ExtendedFlags")

        AttributeNames.Add(600, "NewbieHP")
        AttributeNames.Add(601, "HPLevelUp")
        AttributeNames.Add(602, "HPPerSkill")
        AttributeNames.Add(603, "NewbieNP")
        AttributeNames.Add(604, "NPLevelUp")
        AttributeNames.Add(605, "NPPerSkill")

        AttributeNames.Add(606, "MaxShopItems")
        AttributeNames.Add(607, "PlayerID")
        AttributeNames.Add(608, "ShopRent")
        AttributeNames.Add(610, "ShopFlags")
        AttributeNames.Add(611, "ShopLastUsed")
        AttributeNames.Add(612, "ShopType")

        AttributeNames.Add(615, "InvadersKilled")
        AttributeNames.Add(616, "KilledByInvaders")
        AttributeNames.Add(620, "HouseTemplate")

        AttributeNames.Add(621, "PercentFireDamage")
        AttributeNames.Add(622, "PercentColdDamage")
        AttributeNames.Add(623, "PercentMeleeDamage")
        AttributeNames.Add(624, "PercentProjectileDamage")
        AttributeNames.Add(625, "PercentPoisonDamage")
        AttributeNames.Add(626, "PercentRadiationDamage")
        AttributeNames.Add(627, "PercentEnergyDamage")
        AttributeNames.Add(628, "PercentChemicalDamage")
        AttributeNames.Add(629, "TotalDamage")

        AttributeNames.Add(630, "TrackProjectileDamage")
        AttributeNames.Add(631, "TrackMeleeDamage")
        AttributeNames.Add(632, "TrackEnergyDamage")
        AttributeNames.Add(633, "TrackChemicalDamage")
        AttributeNames.Add(634, "TrackRadiationDamage")
        AttributeNames.Add(635, "TrackColdDamage")
        AttributeNames.Add(636, "TrackPoisonDamage")
        AttributeNames.Add(637, "TrackFireDamage")

        AttributeNames.Add(638, "NPCSpellArg")
        AttributeNames.Add(639, "NPCSpellRet")

        AttributeNames.Add(640, "CityInstance")
        AttributeNames.Add(641, "DistanceToSpawnpoint")

        AttributeNames.Add(651, "AdvantageHash1")
        AttributeNames.Add(652, "AdvantageHash2")
        AttributeNames.Add(653, "AdvantageHash3")
        AttributeNames.Add(654, "AdvantageHash4")
        AttributeNames.Add(655, "AdvantageHash5")

        AttributeNames.Add(656, "ShopIndex")
        AttributeNames.Add(657, "ShopID")

        AttributeNames.Add(658, "IsVehicle")

        AttributeNames.Add(659, "DamageToNano")
        AttributeNames.Add(660, "AccountFlags")
        AttributeNames.Add(661, "DamageToNanoMultiplier")
        AttributeNames.Add(662, "MechData")
        AttributeNames.Add(663, "PointValue")
        AttributeNames.Add(664, "VehicleAC")
        AttributeNames.Add(665, "VehicleDamage")
        AttributeNames.Add(666, "VehicleHealth")
        AttributeNames.Add(667, "VehicleSpeed")

        AttributeNames.Add(668, "BattlestationSide")
        AttributeNames.Add(669, "VP")
        AttributeNames.Add(670, "BattlestationRep")
        AttributeNames.Add(671, "PetState")
        AttributeNames.Add(672, "PaidPoints")

        AttributeNames.Add(700, "ACGItemSeed")
        AttributeNames.Add(701, "ACGItemLevel")
        AttributeNames.Add(702, "ACGItemTemplateID")
        AttributeNames.Add(703, "ACGItemTemplateID2")
        AttributeNames.Add(704, "ACGItemCategoryID")

        AttributeNames.Add(800, "QuestBoothDifficulty")
        AttributeNames.Add(801, "QuestASMinimumRange")
        AttributeNames.Add(802, "QuestASMaximumRange")

        AttributeNames.Add(889, "TargetDistanceChange")

        AttributeNames.Add(900, "TideRequiredDynelID")

        ' 1001 and 1002 are the highest keys, so AttributeName(1003) gives "Attr_1003".
        AttributeNames.Add(1001, "Type")
        AttributeNames.Add(1002, "Instance")

        ' Builds the reverse table used by AttributeNum. This loop must stay after the last
        ' AttributeNames.Add, or attributes added later have no number.
        For Each DictionaryItem As DictionaryEntry In AttributeNames
            ' Some names appear under two numbers: MissionBits at 256 and 257, and DamageType at
            ' 339 and 436. Add would throw on the repeated name, so only the first one met in the
            ' enumeration is kept. Hashtable enumeration does not follow insertion order, so the
            ' order of the Add calls does not decide which of the two numbers AttributeNum
            ' returns.
            If Not AttributeNums.ContainsKey(DictionaryItem.Value) Then
                ' The name becomes the key and the number becomes the value. The number stays a
                ' boxed Int32, which AttributeNum converts back to Integer on assignment.
                AttributeNums.Add(DictionaryItem.Value, DictionaryItem.Key)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The parameter is a Long, and negative codes are accepted. For example, -1 finds no key and
    ''' gives "Action_-1".
    ''' </summary>
    Public Function ActionName(ByVal ActionNum As Long) As String
        ' Keys added from Integer literals are stored as boxed Int32, and a Hashtable key only
        ' matches a boxed value of the same type. The Long argument must therefore be converted
        ' first; a boxed Long would match no Int32 key. A value outside the Int32 range makes
        ' Convert.ToInt32 throw OverflowException.
        ActionName = ActionNames.Item(Convert.ToInt32(ActionNum))
        ' A missing key gives Nothing, which VB compares equal to "". Unknown codes therefore come
        ' back as "Action_" plus the number, e.g. 50 gives "Action_50".
        If ActionName = "" Then ActionName = "Action_" & ActionNum
    End Function

    ''' <summary>
    ''' The Integer argument boxes as Int32 and matches the keys directly, so unlike the Long-taking
    ''' getters this one needs no Convert.ToInt32 and cannot overflow.
    ''' </summary>
    Public Function AttributeName(ByVal AttrNum As Integer) As String
        AttributeName = AttributeNames.Item(AttrNum)
        If AttributeName = "" Then
            ' An unknown number gives "Attr_" plus the number, e.g. 50 gives "Attr_50".
            AttributeName = "Attr_" & AttrNum
        Else
            ' Three entries carry two names joined by a slash, and only the part after the slash
            ' is returned, e.g. 54 gives "Level". AttributeNum does not accept these short forms.
            AttributeName = AttributeName.Replace("Alignment/ClanTokens", "ClanTokens").Replace("Level/NCUCost", "Level").Replace("Strain/OmniTokens", "OmniTokens")
        End If
    End Function

    ''' <summary>
    ''' A round trip only works for names that are present, unique and not shortened. For example,
    ''' 16 gives "Strength" and AttributeNum("Strength") gives back 16, but 54 gives "Level" and
    ''' AttributeNum("Level") gives -1.
    ''' </summary>
    Public Function AttributeNum(ByVal AttrName As String) As Integer
        ' Lookup is by exact, case-sensitive string. A name must match the stored text, including
        ' slash forms such as "Level/NCUCost" and the trailing spaces of "CardOwnerInstance  ".
        ' The shortened names that AttributeName returns, such as "Level", are not keys here and
        ' give -1.
        AttributeNum = AttributeNums.Item(AttrName)
        ' Item gives Nothing for a missing name, and Nothing converts to 0, which is also the real
        ' number of "Flags". ContainsKey tells the two apart, so only an absent name returns -1. A
        ' Nothing name makes the Hashtable indexer throw ArgumentNullException.
        If AttributeNum = 0 AndAlso Not AttributeNums.ContainsKey(AttrName) Then
            ' No key of AttributeNames is negative, so -1 cannot be mistaken for a real attribute
            ' number.
            AttributeNum = -1
        End If
    End Function

    ''' <summary>
    ''' AttrNum only selects a branch and is never converted, so any Long is accepted for it.
    ''' AttrValue goes through Convert.ToInt32 in every branch except 224 and Case Else.
    ''' </summary>
    Public Function AttributeValue(ByVal AttrNum As Long, ByVal AttrValue As Long) As String

        ' Picks the table used to render the value from the attribute number. Several attributes
        ' share a table: 60 and 368 use ProfessionNames, 4 and 367 use BreedNames, 59 and 369 use
        ' GenderNames, and 33 and 213 use SideNames.
        Select Case AttrNum

            ' For example, attribute 76 with value 2 gives "Armor", and value 9 finds no entry and
            ' gives "9".
            Case 76

                AttributeValue = EquipmentPageNames.Item(Convert.ToInt32(AttrValue))

            Case 339, 436, 440

                ' These attributes hold another attribute's number as their value, so the value is
                ' shown as that attribute's name, e.g. 90 gives "ProjectileAC". The name comes
                ' straight from the table, so slash forms such as "Level/NCUCost" are not
                ' shortened the way AttributeName shortens them.
                AttributeValue = AttributeNames.Item(Convert.ToInt32(AttrValue))

            ' Value 12 gives "Meta-Physicist" for both the real and the visual profession
            ' attribute.
            Case 60, 368

                AttributeValue = ProfessionNames.Item(Convert.ToInt32(AttrValue))

            ' Value 4 gives "Atrox" for both 4 and 367.
            Case 4, 367

                AttributeValue = BreedNames.Item(Convert.ToInt32(AttrValue))

            ' Value 0 is a real key here and gives "NONE"; it does not fall back to "0".
            Case 59, 369

                AttributeValue = GenderNames.Item(Convert.ToInt32(AttrValue))

            ' Value 0 gives "Neutral", because 0 is a real key here.
            Case 33, 213

                AttributeValue = SideNames.Item(Convert.ToInt32(AttrValue))

            ' Value 6 has no entry and shows as "6".
            Case 405

                AttributeValue = SchoolNames.Item(Convert.ToInt32(AttrValue))

            Case 251

                ' Only the exact keys of PetCounterNames get a phrase, e.g. 1001. Any other count
                ' falls back to the raw number.
                AttributeValue = PetCounterNames.Item(Convert.ToInt32(AttrValue))

            Case 471

                ' The whole value is looked up as one key. Only 0 or a value with a single set bit
                ' has a name; a value with two bits set, such as 3, has no entry and shows as "3".
                AttributeValue = MapsANames.Item(Convert.ToInt32(AttrValue))

            ' A single-bit value such as 2048 gives "Borealis City", and -2147483648 gives
            ' "Wartorn Valley".
            Case 472

                AttributeValue = MapsBNames.Item(Convert.ToInt32(AttrValue))

            ' Value 0 is a real key and gives "Thin".
            Case 47

                AttributeValue = FatnessNames.Item(Convert.ToInt32(AttrValue))

            ' Value 0 is a real key and gives "None"; it does not fall back to "0".
            Case 470

                ' The value is not split into bits here either. For example, 6 has no entry and
                ' shows as "6" rather than as People and Monsters.
                AttributeValue = MapOptionNames.Item(Convert.ToInt32(AttrValue))

            ' This is the only table branch without Convert.ToInt32, so a Long beyond the Int32
            ' range is accepted. Bits above 31 are never tested, so 4294967297 (2^32 + 1) gives
            ' just "PVP".
            Case 224

                Dim tmp As String
                Dim i As Integer

                ' If no bit is set the text stays empty, and the check after the Select turns it
                ' into "0".
                tmp = ""

                ' Tests all 32 bits and lists the name of each set bit, lowest bit first. For
                ' example, 5 gives "PVP, Moving" and 131072 gives "CanSwimInWater". Bit 31 is read
                ' only as CheckBit reads it.
                For i = 0 To 31
                    ' A negative Int32-range value passes the bit-31 test, because its bits 31 to
                    ' 63 are all set. For example, -1 lists all 32 positions, with missing ones as
                    ' "Feature_" names.
                    If CheckBit(AttrValue, i) Then
                        ' The separator goes in before every name except the first, so the list
                        ' never starts or ends with a comma.
                        If tmp <> "" Then tmp = tmp & ", "
                        ' A set bit with no entry, such as 16 or 20 to 23, shows as "Feature_"
                        ' plus its position. For example, 65536 gives "Feature_16".
                        If Not FeatureNames.Item(i) = "" Then
                            ' The loop index i is an Integer, so it matches the Int32 keys of
                            ' FeatureNames without conversion.
                            tmp = tmp & FeatureNames.Item(i)
                        Else
                            tmp = tmp & "Feature_" & i
                        End If
                    End If
                Next

                ' The text holds one name per set bit in rising bit order, and it is empty only
                ' when bits 0 to 31 are all clear.
                AttributeValue = tmp

            ' CStr of a Long is never empty, so the check after End Select leaves this branch
            ' alone. Negative values keep their sign; for example, -5 gives "-5".
            Case Else

                ' Any attribute not listed above shows its value as plain digits.
                AttributeValue = CStr(AttrValue)

        End Select

        ' Catches every case whose table has no entry for the value. The lookup gives Nothing,
        ' which equals "" here, so the raw number is shown instead, e.g. Fatness 5 gives "5".
        ' Convert.ToInt32 runs before each lookup, so a value outside the Int32 range throws
        ' OverflowException and never reaches this fallback.
        If AttributeValue = "" Then
            ' Assigning the Long to the String result converts it to its decimal text, the same
            ' digits CStr gives in Case Else.
            AttributeValue = AttrValue
        End If

    End Function

    ''' <summary>
    ''' There is no fallback here. A position with no entry returns Nothing rather than a
    ''' placeholder. Any Integer is accepted, because a missing Hashtable key gives Nothing instead
    ''' of an exception.
    ''' </summary>
    Public Function CanFlagName(ByVal Pos As Integer) As String
        CanFlagName = CanFlagNames.Item(Pos)
    End Function

    ''' <summary>
    ''' Keys 0 to 31 are all present, so only positions outside that range return Nothing.
    ''' </summary>
    Public Function FlagName(ByVal Pos As Integer) As String
        FlagName = FlagNames.Item(Pos)
    End Function

    ''' <summary>
    ''' Positions 9 to 11 and anything outside 0 to 31 have no entry and return Nothing.
    ''' </summary>
    Public Function NanoFlagName(ByVal Pos As Integer) As String
        NanoFlagName = NanoFlagNames.Item(Pos)
    End Function

    ''' <summary>
    ''' The Integer parameter matches the Int32 keys directly, so this getter, unlike ActionName and
    ''' OpName, makes no conversion that could overflow.
    ''' </summary>
    Public Function FuncName(ByVal FuncNum As Integer) As String
        ' Uses the same fallback as ActionName, e.g. 53001 gives "Func_53001".
        FuncName = FunctionNames.Item(FuncNum)
        If FuncName = "" Then FuncName = "Func_" & FuncNum
    End Function

    Public Function OnName(ByVal EventNum As Long) As String
        ' OnNames has gaps, e.g. 6 and 11, which come back as "On_6" and "On_11". A value outside
        ' the Int32 range throws OverflowException.
        OnName = OnNames.Item(Convert.ToInt32(EventNum))
        If OnName = "" Then OnName = "On_" & EventNum
    End Function

    Public Function OpName(ByVal OpNum As Long) As String
        ' An unknown operator gives "Op_" plus the number. 999 is a real entry and returns "Not
        ' Set", not a placeholder.
        OpName = OperatorNames.Item(Convert.ToInt32(OpNum))
        ' Negative numbers are accepted. For example, -1 finds no key and gives "Op_-1".
        If OpName = "" Then OpName = "Op_" & OpNum
    End Function

    ''' <summary>
    ''' Unlike FuncName, OnName, OpName and the other getters with a prefix fallback, the three
    ''' placement getters return Nothing on a miss, so callers must handle Nothing themselves.
    ''' </summary>
    Public Function PlacementArmorFlagName(ByVal Pos As Integer) As String
        ' Keys run from 1 to 15, so 0 or any higher position returns Nothing.
        PlacementArmorFlagName = PlacementArmorFlagNames.Item(Pos)
    End Function

    Public Function PlacementImplantFlagName(ByVal Pos As Integer) As String
        ' Keys run from 1 to 13, so 0 or any higher position returns Nothing.
        PlacementImplantFlagName = PlacementImplantFlagNames.Item(Pos)
    End Function

    Public Function PlacementWeaponFlagName(ByVal Pos As Integer) As String
        ' Keys run from 1 to 15, so 0 or any higher position returns Nothing.
        PlacementWeaponFlagName = PlacementWeaponFlagNames.Item(Pos)
    End Function

    Public Function TargetName(ByVal TargNum As Long) As String
        ' Only 1, 2, 3, 14 and 23 have names; any other number gives "Target_" plus the number.
        TargetName = TargetNames.Item(Convert.ToInt32(TargNum))
        ' The fallback keeps the caller's Long as passed. For example, 4 gives "Target_4" and 15
        ' gives "Target_15".
        If TargetName = "" Then TargetName = "Target_" & TargNum
    End Function

End Class
