Option Strict Off
Option Explicit On

Imports SolidEdgeFramework
Imports SolidEdgePart
Imports SolidEdgeAssembly
Imports SolidEdgeConstants
Imports SolidEdgeGeometry
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeDraft
Imports System.Math

Partial Module CadRoutines

    ''' <summary>
    ''' Writes one custom property per design value of objComponent into objCadPart through
    ''' SetCustomInfo. PreString is put in front of every property name. strPostString is used only
    ''' on ProductType for the ACME, cycloidal and elliptical types. Action is passed unchanged to
    ''' every write. A component that is none of the listed types gets only the version property.
    ''' </summary>
    Public Sub ProcessCustomProperty(ByVal objComponent As Object, ByVal objCadPart As Object, ByVal PreString As String, ByVal strPostString As String, ByVal Action As String)

        ' The status line is set before any write, so it shows while the properties are written.
        Call frmGearTrax.DrawStatusText("Writing custom property")

        'Save the decimal setting
        Dim save_decimal_places As Options.enmDecimalPlaces = objOptions.Decimal_Places

        ' The shared option is switched to Normal for as long as the writes run and is put back at
        ' the end from save_decimal_places. Any other code that reads objOptions while this method
        ' runs sees Normal.
        objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal
        ' This flag is left False when the method returns; nothing here sets it back.
        frmGearTrax.blnCreatingModel = False

        ' The Action test ignores case, so "save", "Save" and "SAVE" take the same path.
        If UCase(Action) <> "SAVE" Then
            ' Properties() is called late-bound, which Option Strict Off permits, and is indexed
            ' by the name "Custom". The lookup runs for every Action except SAVE in any letter
            ' case. If objCadPart has no such member, the exception leaves this method after
            ' Decimal_Places was set to Normal and before the version is written.
            Dim objCustomProps As Object = objCadPart.Properties()("Custom")
        End If

        ' mySpur and myGear are assigned only in the Spur branch, and myBevel and myBevel2 only in
        ' the Bevel branch. The other types declare their own locals.
        Dim mySpur As Spur
        Dim myGear As Spur
        Dim myBevel As Bevel
        Dim myBevel2 As Bevel

        ' The version is written before the type test, so every part gets it, including a
        ' component of a type that is not handled below.
        SetCustomInfo(objCadPart, PreString & "GearTrax Version", "", My.Application.Info.Version.ToString, 0, Action)

        ' For a Spur, the mate is chosen by object identity. Only the shared objSpurGear gets
        ' objSpurPinion as its mate. Any other Spur, the pinion or a separate copy alike, gets
        ' objSpurGear. Every property whose name starts with "mg" is read from that mate.
        If TypeOf objComponent Is Spur Then
            ' The TypeOf test has just passed, so this CType cannot fail. mySpur and objComponent
            ' then refer to the same object, and every value without the mg prefix below is read
            ' from it.
            mySpur = CType(objComponent, Spur)
            If mySpur Is objSpurGear Then
                ' If objSpurPinion is Nothing at this point, the first mg read, mgGear Type,
                ' throws and nothing after it is written.
                myGear = objSpurPinion
            Else
                ' For the pinion, this pairs it with the shared gear, so the pinion's part records
                ' the gear's tooth count as mgNumber of Teeth. If objSpurGear is Nothing, the same
                ' first mg read throws.
                myGear = objSpurGear
            End If

            ' One ProductType covers spur and helical alike; the helix angle test further down
            ' decides which measurement names follow.
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "Spur/Helical", 0, Action)
            ' Gear Standard is written as the enum member name, so Custom_Coefficients or
            ' Free_Form appear literally. The same standard decides the coefficient block further
            ' down.
            SetCustomInfo(objCadPart, PreString & "Gear Standard", "", mySpur.Gear_Standard.ToString, 0, Action)
            ' Gear Type holds the External_Internal_Rack name. The same value later picks between
            ' the Over and Between measurement names, and a rack gets neither.
            SetCustomInfo(objCadPart, PreString & "Gear Type", "", mySpur.External_Internal_Rack.ToString, 0, Action)
            ' The mate's gear type is written next to this one so that an internal gear and its
            ' pinion each record the other's kind.
            SetCustomInfo(objCadPart, PreString & "mgGear Type", "", myGear.External_Internal_Rack.ToString, 0, Action)
            ' Every name is PreString joined to a fixed label with no separator. A PreString of
            ' "P_" gives "P_Name", and an empty PreString gives "Name".
            SetCustomInfo(objCadPart, PreString & "Name", "", mySpur.strName, 0, Action)
            ' LengthUnits goes in as it is, without ToString. The internal spline branch later
            ' appends the same kind of value to its minor diameter text.
            SetCustomInfo(objCadPart, PreString & "Units", "", mySpur.LengthUnits, 0, Action)
            ' CStr and ToString give the same digits for a whole tooth count such as 24, giving
            ' "24". The later types use ToString for the same name.
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", CStr(mySpur.intNumberOfTeeth), 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgNumber of Teeth", "", CStr(myGear.intNumberOfTeeth), 0, Action)
            ' Both the transverse and the normal pitch values are written for every Spur, straight
            ' or helical. The straight/helical split only starts at the measurement block.
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch", "", mySpur.Pitch_Diametral.ToString, 0, Action)
            ' Neither pitch has an mg partner, so the mate's pitch is not recorded in this branch.
            SetCustomInfo(objCadPart, PreString & "Normal Diametral Pitch", "", mySpur.Pitch_Diametral_Normal.ToString, 0, Action)
            ' Module is formatted with the component's own strDecimals pattern instead of
            ' ToString, so its digits follow that pattern.
            SetCustomInfo(objCadPart, PreString & "Module", "", Format$(mySpur.dblModule, mySpur.strDecimals), 0, Action)
            ' Unlike Module above, Normal Module uses ToString. Its digits follow the default
            ' Double formatting and the current culture, not the strDecimals pattern.
            SetCustomInfo(objCadPart, PreString & "Normal Module", "", mySpur.Normal_Module.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle", "", mySpur.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Normal Pressure Angle", "", mySpur.Pressure_Angle_Normal.ToString, 0, Action)
            ' The pitch, base, form, minor and major diameters are this gear's own. Only the form
            ' diameter ever gets an mg value, and only under Free_Form.
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", mySpur.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Base Diameter", "", mySpur.Diameter_Base.ToString, 0, Action)
            ' Form Diameter and the Diameter True Involute Form entry further down read the same
            ' property, so both names carry one value.
            SetCustomInfo(objCadPart, PreString & "Form Diameter", "", mySpur.Diameter_True_Involute_Form.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Minor Diameter", "", mySpur.Diameter_Minor.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Major Diameter", "", mySpur.Diameter_Major.ToString, 0, Action)
            ' The mate's addendum and dedendum appear only in the Free_Form block, and the mate's
            ' whole depth is never written.
            SetCustomInfo(objCadPart, PreString & "Addendum", "", mySpur.Addendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Dedendum", "", mySpur.Dedendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Whole Depth", "", mySpur.Whole_Depth.ToString, 0, Action)
            ' The helical branch writes Tooth Thickness again from the same property, so for a
            ' helical gear this name is set twice to one value.
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness", "", mySpur.Tooth_Thickness.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Normal", "", mySpur.Tooth_Thickness_Normal.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Fillet Radius", "", mySpur.Fillet_Radius.ToString, 0, Action)
            ' Face Width and mgFace Width are written as a pair, so a part made for either gear of
            ' the pair carries both widths.
            SetCustomInfo(objCadPart, PreString & "Face Width", "", mySpur.Face_Width.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgFace Width", "", myGear.Face_Width.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter True Involute Form", "", mySpur.Diameter_True_Involute_Form.ToString, 0, Action)

            ' BlankOD reads Blank_OD_of_Internal_Gear and is written whatever
            ' External_Internal_Rack says, so external gears and racks carry it too.
            SetCustomInfo(objCadPart, PreString & "BlankOD", "", mySpur.Blank_OD_of_Internal_Gear.ToString, 0, Action)

            ' The coefficients are written only for Custom_Coefficients. Free_Form writes the
            ' mate's free-form tooth values instead. Every other standard writes neither group, so
            ' those property names stay as SetCustomInfo finds them.
            If mySpur.Gear_Standard = Spur.Standards.Custom_Coefficients Then
                ' These coefficients are this gear's only. The mate's coefficients are not written
                ' under any standard.
                SetCustomInfo(objCadPart, PreString & "Coefficient Addendum", "", mySpur.Coefficient_Addendum.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Coefficient Clearance", "", mySpur.Coefficient_Clearance.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Coefficient Fillet", "", mySpur.Coefficient_Fillet.ToString, 0, Action)
            ElseIf mySpur.Gear_Standard = Spur.Standards.Free_Form Then
                ' Free_Form lets each gear of the pair have its own addendum, dedendum, thickness,
                ' fillet and form diameter, so the mate's values are written alongside this gear's
                ' own.
                SetCustomInfo(objCadPart, PreString & "mgAddendum", "", myGear.Addendum.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "mgDedendum", "", myGear.Dedendum.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "mgTooth Thickness Normal", "", myGear.Tooth_Thickness_Normal.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "mgFillet Radius", "", myGear.Fillet_Radius.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "mgDiameter True Involute Form", "", myGear.Diameter_True_Involute_Form.ToString, 0, Action)
            End If

            ' Written as the literal strings "True" or "False", not as the enum name of
            ' Manufacturing_Method. Any method other than Full_Fillet_Radius gives "False".
            If mySpur.Manufacturing_Method = Spur.ManufacturingMethod.Full_Fillet_Radius Then
                SetCustomInfo(objCadPart, PreString & "Full Fillet Radius", "", "True", 0, Action)
            Else
                SetCustomInfo(objCadPart, PreString & "Full Fillet Radius", "", "False", 0, Action)
            End If

            ' Hob protuberance, backlash, topping adjustment and tip radius are written in
            ' own/mate pairs, so the part holds both gears' values side by side.
            SetCustomInfo(objCadPart, PreString & "Hob Protuberance", "", mySpur.Hob_Protuberance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgHob Protuberance", "", myGear.Hob_Protuberance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Circular Pitch", "", mySpur.Circular_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Backlash", "", mySpur.Backlash.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgBacklash", "", myGear.Backlash.ToString, 0, Action)
            ' Addendum Modification has no mg partner, but its coefficient has one, on the next
            ' two lines.
            SetCustomInfo(objCadPart, PreString & "Addendum Modification", "", mySpur.Addendum_Modification.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Modification Coefficient", "", mySpur.Addendum_Modification_Coefficient.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgAddendum Modification Coefficient", "", myGear.Addendum_Modification_Coefficient.ToString, 0, Action)
            ' Helix Angle and Helix Direction are written for straight spurs too. The helical
            ' branch below repeats them under the names Helical Angle - Ref and Hand of Helix.
            SetCustomInfo(objCadPart, PreString & "Helix Angle", "", mySpur.Helix_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Helix Direction", "", mySpur.Helix_Direction.ToString, 0, Action)
            ' Lead is written from the Lead property for every Spur, with no test on the helix
            ' angle.
            SetCustomInfo(objCadPart, PreString & "Lead", "", mySpur.Lead.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Topping Adjustment", "", mySpur.Topping_Adjustment.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgTopping Adjustment", "", myGear.Topping_Adjustment.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Tip Radius", "", mySpur.Tooth_Tip_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgTooth Tip Radius", "", myGear.Tooth_Tip_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "AGMA Quality Class", "", mySpur.AGMA_Class.ToString, 0, Action)
            ' Code Tooth Thickness is written through ToString for both gears. The mate's value is
            ' on the mgCode line two lines below, after mgAGMA Quality Class.
            SetCustomInfo(objCadPart, PreString & "Code Tooth Thickness", "", mySpur.Code_Tooth_Thickness.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgAGMA Quality Class", "", myGear.AGMA_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgCode Tooth Thickness", "", myGear.Code_Tooth_Thickness.ToString, 0, Action)
            ' These tolerance values are already text, so they are passed without ToString.
            SetCustomInfo(objCadPart, PreString & "Radial Runout", "", mySpur.Radial_Runout, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Variation", "", mySpur.Pitch_Variation, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Profile", "", mySpur.Profile, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Alignment", "", mySpur.Tooth_Alignment, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Total Composite", "", mySpur.Total_Composite, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth to Tooth Composite", "", mySpur.Tooth_to_Tooth_Composite, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tolerance Tooth Thickness", "", mySpur.Tolerance_Tooth_Thickness, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Cumulative Pitch Deviation Tolerance", "", mySpur.Cumulative_Pitch_Deviation_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Tolerance", "", mySpur.Diameter_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Helix Form Tolerance", "", mySpur.Helix_Form_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Helix Slope Tolerance", "", mySpur.Helix_Slope_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Helix Tolerance Total", "", mySpur.Helix_Tolerance_Total, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Profile Form Tolerance", "", mySpur.Profile_Form_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Profile Slope Tolerance", "", mySpur.Profile_Slope_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Profile Tolerance Total", "", mySpur.Profile_Tolerance_Total, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Single Flank Composite Tolerance T2T", "", mySpur.Single_Flank_Composite_Tolerance_T2T, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Single Flank Composite Tolerance Total", "", mySpur.Single_Flank_Composite_Tolerance_Total, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Single Pitch Deviation Tolerance", "", mySpur.Single_Pitch_Deviation_Tolerance, 0, Action)
            ' Gear Tooth Quality, Series Allowance, Series Tolerance, Tooth Thickness Tolerance
            ' and Upper Tooth Thickness Allowance are written here and again after the span block,
            ' where Gear Tooth Quality takes Gear_Tooth_Quality instead of intDINGearToothQuality.
            ' Which value the part ends with depends on how SetCustomInfo treats a name it has
            ' already written.
            SetCustomInfo(objCadPart, PreString & "Gear Tooth Quality", "", mySpur.intDINGearToothQuality.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Series Allowance", "", mySpur.Series_Allowance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Series Tolerance", "", mySpur.Series_Tolerance.ToString, 0, Action)
            ' The mate gets only the first three of this group. Its tooth thickness tolerance and
            ' upper allowance are not written.
            SetCustomInfo(objCadPart, PreString & "mgGear Tooth Quality", "", myGear.intDINGearToothQuality.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgSeries Allowance", "", myGear.Series_Allowance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgSeries Tolerance", "", myGear.Series_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Tolerance", "", mySpur.Tooth_Thickness_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Upper Tooth Thickness Allowance", "", mySpur.Upper_Tooth_Thickness_Allowance.ToString, 0, Action)

            ' The helix angle is rounded to 4 decimals before the zero test, so a residue such as
            ' 0.00004 still counts as a straight spur and gets the pin labels, while 0.0001 stays
            ' non-zero and switches every measurement below to the ball labels. Both branches
            ' write the same two measurement values under different names.
            If Round(mySpur.dblHelicalAngle, 4) = 0 Then
                ' Only External and Internal get a measurement property. A rack matches neither
                ' branch and gets no over or between value, but the pin diameter after this If is
                ' still written.
                If mySpur.External_Internal_Rack = Spur.ExternalInternalRack.External Then
                    ' Min comes from Measurement_Over_Under_Pin_Minimum and Max from the
                    ' unsuffixed Measurement_Over_Under_Pin. Every other measurement name below
                    ' uses the same two properties.
                    SetCustomInfo(objCadPart, PreString & "Measurement Over Pins - Min", "", mySpur.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString & "Measurement Over Pins - Max", "", mySpur.Measurement_Over_Under_Pin.ToString, 0, Action)
                ElseIf mySpur.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                    SetCustomInfo(objCadPart, PreString & "Measurement Between Pins - Min", "", mySpur.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString & "Measurement Between Pins - Max", "", mySpur.Measurement_Over_Under_Pin.ToString, 0, Action)
                End If
                SetCustomInfo(objCadPart, PreString & "Pin Diameter", "", mySpur.Pin_Diameter.ToString, 0, Action)
            Else
                If mySpur.External_Internal_Rack = Spur.ExternalInternalRack.External Then
                    SetCustomInfo(objCadPart, PreString & "Measurement Over Balls - Min", "", mySpur.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString & "Measurement Over Balls - Max", "", mySpur.Measurement_Over_Under_Pin.ToString, 0, Action)
                ElseIf mySpur.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                    SetCustomInfo(objCadPart, PreString & "Measurement Between Balls - Min", "", mySpur.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString & "Measurement Between Balls - Max", "", mySpur.Measurement_Over_Under_Pin.ToString, 0, Action)
                End If
                ' The ball diameter is the same Pin_Diameter value that the straight branch writes
                ' as Pin Diameter; only the property name changes.
                SetCustomInfo(objCadPart, PreString & "Ball Diameter", "", mySpur.Pin_Diameter.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Tooth Thickness", "", mySpur.Tooth_Thickness.ToString, 0, Action)
                ' These entries copy values already written under other names: Helix Angle, Helix
                ' Direction, Pitch Diameter, Base Diameter and Tooth Thickness Normal. A straight
                ' spur gets none of them.
                SetCustomInfo(objCadPart, PreString & "Helical Angle - Ref", "", mySpur.Helix_Angle.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Hand of Helix", "", mySpur.Helix_Direction.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter - Ref", "", mySpur.Diameter_Pitch.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Base Diameter - Ref", "", mySpur.Diameter_Base.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Actl Circ Tooth THK - Norm at Pitch Dia", "", mySpur.Tooth_Thickness_Normal.ToString, 0, Action)
            End If
            ' The span and chordal values are written for every Spur, straight or helical.
            SetCustomInfo(objCadPart, PreString & "Span Measurement", "", mySpur.Span_Measurement.ToString, 0, Action)
            ' The span group reads three values, the nominal span, its minimum and the teeth to
            ' gage over. All three go through ToString.
            SetCustomInfo(objCadPart, PreString & "Span Measurement Minimum", "", mySpur.Span_Measurement_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Span Measurement Teeth to Gage Over", "", mySpur.Span_Measurement_Teeth_to_Gage_Over.ToString, 0, Action)
            ' The three chordal values are written as a group with no test on gear type, so racks
            ' and internal gears carry them too.
            SetCustomInfo(objCadPart, PreString & "Chordal Tooth Height", "", mySpur.Chordal_Tooth_Height.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Chordal Tooth Reference Circle", "", mySpur.Chordal_Tooth_Reference_Circle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Chordal Tooth Thickness", "", mySpur.Chordal_Tooth_Thickness.ToString, 0, Action)
            ' From here, the test master and material values go in without ToString, as the
            ' tolerance strings above do.
            SetCustomInfo(objCadPart, PreString & "Test Master Gear Pitch Diameter", "", mySpur.Test_Master_Gear_Pitch_Diameter, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Test Radius Max Tooth Thickness", "", mySpur.Test_Radius_Max, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Test Radius Min Tooth Thickness", "", mySpur.Test_Radius_Min, 0, Action)
            ' The Bevel and worm branches write this same name, Compressive Yeild Strength PSI,
            ' character for character. A lookup by this name therefore finds any of the three
            ' types.
            SetCustomInfo(objCadPart, PreString & "Compressive Yeild Strength PSI", "", mySpur.Compressive_Yield_Strength_PSI, 0, Action)
            ' Material is the only value in this material group that is written through ToString.
            SetCustomInfo(objCadPart, PreString & "Material", "", mySpur.Material.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modulus of Elasticity", "", mySpur.Modulus_of_Elasticity_KSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Poissons Ratio", "", mySpur.Poissons_Ratio, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Safe Bending Strength PSI", "", mySpur.Safe_Bending_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Shrinkage Rate", "", mySpur.Shrinkage_Rate, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tensile Strength Ultimate PSI", "", mySpur.Tensile_Strength_Ultimate_PSI, 0, Action)
            ' The APL and BPL groups each write Amount, Diameter, Length and Type, eight
            ' properties in all. Each value goes through ToString.
            SetCustomInfo(objCadPart, PreString & "Modification Profile APL Amount", "", mySpur.Modification_Profile_APL_Amount.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile APL Diameter", "", mySpur.Modification_Profile_APL_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile APL Length", "", mySpur.Modification_Profile_APL_Length.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile APL Type", "", mySpur.Modification_Profile_APL_Type.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile BPL Amount", "", mySpur.Modification_Profile_BPL_Amount.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile BPL Diameter", "", mySpur.Modification_Profile_BPL_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile BPL Length", "", mySpur.Modification_Profile_BPL_Length.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modification Profile BPL Type", "", mySpur.Modification_Profile_BPL_Type.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Gear Tooth Quality", "", mySpur.Gear_Tooth_Quality.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Series Allowance", "", mySpur.Series_Allowance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Series Tolerance", "", mySpur.Series_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Tolerance", "", mySpur.Tooth_Thickness_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Upper Tooth Thickness Allowance", "", mySpur.Upper_Tooth_Thickness_Allowance.ToString, 0, Action)

            ' This reads the module-level objAPSpurGear, not mySpur. The pinion, the gear and any
            ' other Spur all get the same Center Distance Extension from that one shared object.
            SetCustomInfo(objCadPart, PreString & "Center Distance Extension", "", objAPSpurGear.Center_Distance_Extension.ToString, 0, Action)

            ' InternalID is passed as the raw strInternalID string. Each branch in this method
            ' writes an InternalID entry, so every handled type carries one.
            SetCustomInfo(objCadPart, PreString & "InternalID", "", mySpur.strInternalID, 0, Action)

            SetCustomInfo(objCadPart, PreString & "Crowning Type", "", mySpur.Crowning_Type.ToString, 0, Action)
            ' Crowning Drop and Crowning Radius are written whatever Crowning_Type holds, because
            ' no branch here tests the type.
            SetCustomInfo(objCadPart, PreString & "Crowning Drop", "", mySpur.Crowning_Drop.ToString, 0, Action)
            ' This is the same Crowning_Radius that CreateToothEntitiesOnly uses to thin each
            ' crowned section.
            SetCustomInfo(objCadPart, PreString & "Crowning Radius", "", mySpur.Crowning_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Crowning_Sketches", "", mySpur.Crowning_Sketches.ToString, 0, Action)

        ElseIf TypeOf objComponent Is Bevel Then
            ' Option Strict Off lets objComponent, typed Object, be assigned to a Bevel without
            ' CType. The TypeOf test above guarantees the cast holds.
            myBevel = objComponent
            ' The mate of a bevel is found in two ways. The shared pair objBevel01 and objBevel02
            ' is matched by identity. The edit copies are matched by the exact strName
            ' "myBevelEdit01" or "myBevelEdit02" and take their mate from frmCadEditModels. A
            ' bevel that fits none of the four leaves myBevel2 as Nothing, and the first "mg" read
            ' below then fails, so a caller must pass one of these four.
            If myBevel Is objBevel01 Then
                ' The identity tests run before the strName tests. A shared bevel whose strName
                ' happens to be myBevelEdit01 still pairs with the other shared bevel.
                myBevel2 = objBevel02
            ElseIf myBevel Is objBevel02 Then
                myBevel2 = objBevel01
            ElseIf myBevel.strName = "myBevelEdit01" Then
                ' The edit copies pair by name only. A bevel named myBevelEdit01 gets
                ' frmCadEditModels.myBevelEdit02 even if it is not the object held in that form.
                myBevel2 = frmCadEditModels.myBevelEdit02
            ElseIf myBevel.strName = "myBevelEdit02" Then
                myBevel2 = frmCadEditModels.myBevelEdit01
            End If

            ' Only Bevel writes this ProductType; the "mg" values in this branch come from
            ' myBevel2.
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "Bevel", 0, Action)
            SetCustomInfo(objCadPart, PreString & "Units", "", myBevel.LengthUnits, 0, Action)
            ' Name is written with the same strName that decided the edit-copy pairing above.
            SetCustomInfo(objCadPart, PreString & "Name", "", myBevel.strName, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", CStr(myBevel.intNumberOfTeeth), 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgNumber of Teeth", "", CStr(myBevel2.intNumberOfTeeth), 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch", "", myBevel.Diametral_Pitch.ToString, 0, Action)
            ' Module reads Modular through ToString here, without the strDecimals pattern the Spur
            ' branch uses.
            SetCustomInfo(objCadPart, PreString & "Module", "", myBevel.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Bevel Type", "", myBevel.Bevel_Type.ToString, 0, Action)
            ' Bevel writes Manufacturing Method as its ToString text. Spur instead turns its
            ' method into the True/False Full Fillet Radius entry.
            SetCustomInfo(objCadPart, PreString & "Manufacturing Method", "", myBevel.Manufacturing_Method.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle", "", myBevel.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", myBevel.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum", "", myBevel.Addendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Dedendum", "", myBevel.Dedendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Whole Depth", "", myBevel.Whole_Depth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness", "", myBevel.Tooth_Thickness.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Fillet Radius", "", myBevel.Fillet_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Circular Pitch", "", myBevel.Circular_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Backlash", "", myBevel.Backlash.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Modification", "", myBevel.Addendum_Modification.ToString, 0, Action)
            ' The Bevel property is Coefficient_Addendum_Modification, but it goes out under the
            ' same names Spur uses, Addendum Modification Coefficient and its mg partner.
            SetCustomInfo(objCadPart, PreString & "Addendum Modification Coefficient", "", myBevel.Coefficient_Addendum_Modification.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgAddendum Modification Coefficient", "", myBevel2.Coefficient_Addendum_Modification.ToString, 0, Action)
            ' The name says Pinion, but the value is myBevel's own Spiral_Direction. The gear's
            ' part therefore records its own hand under this name too.
            SetCustomInfo(objCadPart, PreString & "Hand of Spiral, Pinion", "", myBevel.Spiral_Direction.ToString, 0, Action)
            ' Spiral Angle and K Factor have no mg partner; they are read from this bevel alone.
            SetCustomInfo(objCadPart, PreString & "Spiral Angle", "", myBevel.Spiral_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "K Factor", "", myBevel.K_Factor.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Face Width", "", myBevel.Face_Width.ToString, 0, Action)
            ' Six mg values are read from myBevel2 in this branch: teeth, addendum modification
            ' coefficient, face width, backlash, crown to back and web thickness.
            SetCustomInfo(objCadPart, PreString & "mgFace Width", "", myBevel2.Face_Width.ToString, 0, Action)
            ' Back Lash and mgBack Lash repeat the backlash values under a second pair of names,
            ' so drawings that use either spelling find a value.
            SetCustomInfo(objCadPart, PreString & "Back Lash", "", myBevel.Backlash.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgBack Lash", "", myBevel2.Backlash.ToString, 0, Action)
            ' CrowntoBack is written with no spaces. The Pitch Apex to Crown entry further down
            ' reads a different property, Crown_To_Apex.
            SetCustomInfo(objCadPart, PreString & "CrowntoBack", "", myBevel.Crown_To_Back.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgCrowntoBack", "", myBevel2.Crown_To_Back.ToString, 0, Action)
            ' The pitch, face and root angles are this bevel's own; the mate's angles are not
            ' written.
            SetCustomInfo(objCadPart, PreString & "Pitch Angle", "", myBevel.Angle_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Face Angle", "", myBevel.Angle_Face.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Root Angle", "", myBevel.Angle_Root.ToString, 0, Action)
            ' The shaft angle written here is the sum of both pitch angles.
            SetCustomInfo(objCadPart, PreString & "Shaft Angle", "", myBevel.Angles_Sum_of_Pitch, 0, Action)
            ' Web thickness and its mg partner go in without ToString, like the Shaft Angle sum
            ' above.
            SetCustomInfo(objCadPart, PreString & "Web Thickness", "", myBevel.Web_Thickness, 0, Action)
            SetCustomInfo(objCadPart, PreString & "mgWeb Thickness", "", myBevel2.Web_Thickness, 0, Action)
            ' Mounting Distance, Pitch Apex to Crown and Outer Cone Distance are this bevel's
            ' alone.
            SetCustomInfo(objCadPart, PreString & "Mounting Distance", "", myBevel.Mounting_Distance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Apex to Crown", "", myBevel.Crown_To_Apex.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Outer Cone Distance", "", myBevel.Outer_Cone_Distance.ToString, 0, Action)
            ' Bevel writes only the AGMA class. It writes no Code Tooth Thickness and no mg
            ' quality values.
            SetCustomInfo(objCadPart, PreString & "AGMA Quality Class", "", myBevel.AGMA_Class.ToString, 0, Action)
            ' The material block uses the same seven names as the Spur and worm branches, with
            ' Material through ToString and the rest as they are.
            SetCustomInfo(objCadPart, PreString & "Compressive Yeild Strength PSI", "", myBevel.Compressive_Yield_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Material", "", myBevel.Material.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modulus of Elasticity", "", myBevel.Modulus_of_Elasticity_KSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Poissons Ratio", "", myBevel.Poissons_Ratio, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Safe Bending Strength PSI", "", myBevel.Safe_Bending_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Shrinkage Rate", "", myBevel.Shrinkage_Rate, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tensile Strength Ultimate PSI", "", myBevel.Tensile_Strength_Ultimate_PSI, 0, Action)
            ' Lead crowning has its own three names here. The Spur names Crowning Type, Drop and
            ' Radius are not reused for a bevel.
            SetCustomInfo(objCadPart, PreString & "Lead Crowning Type", "", myBevel.Lead_Crowning_Type.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Lead Crowning Drop", "", myBevel.Lead_Crowning_Drop.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Lead Crowning Radius", "", myBevel.Lead_Crowning_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", myBevel.strInternalID, 0, Action)

        ElseIf TypeOf objComponent Is Sprocket Then
            ' The same implicit conversion from Object is used for each remaining type. Each is
            ' guarded by its TypeOf test.
            Dim mySprocket As Sprocket = objComponent
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "Sprocket", 0, Action)
            SetCustomInfo(objCadPart, PreString & "Units", "", mySprocket.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", mySprocket.intNumberOfTeeth.ToString, 0, Action)
            ' Chain Pitch goes in without ToString, unlike the other sprocket numbers.
            SetCustomInfo(objCadPart, PreString & "Chain Pitch", "", mySprocket.Chain_Pitch, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", mySprocket.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Chain Number", "", mySprocket.Chain_Number.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Roller", "", mySprocket.Roller_Diameter.ToString, 0, Action)
            ' Besides the pitch diameter, the only sizes written are Roller Diameter and Sprocket
            ' Width; no outside diameter is written for a sprocket.
            SetCustomInfo(objCadPart, PreString & "Sprocket Width", "", mySprocket.Sprocket_Width.ToString, 0, Action)
            ' Only the sprocket and V-belt flags pass "bln" as the third argument; every other
            ' call passes "".
            SetCustomInfo(objCadPart, PreString & "Pointed Tooth", "bln", mySprocket.Pointed_Tooth.ToString, 0, Action)
            ' The bln tag goes with the flag names, but the values themselves are still text from
            ' ToString.
            SetCustomInfo(objCadPart, PreString & "Double Pitch Single Duty", "bln", mySprocket.Double_Pitch_Single_Duty.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Strands", "", mySprocket.intNumberOfStrands.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Series", "", mySprocket.Chain_Series.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", mySprocket.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", mySprocket.strName, 0, Action)

        ElseIf TypeOf objComponent Is BeltPulley Then
            ' ElseIf stops at the first match, so the order of these TypeOf tests matters only for
            ' an object that passes more than one of them.
            Dim myBeltPulley As BeltPulley = objComponent
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "Belt Pulley", 0, Action)
            SetCustomInfo(objCadPart, PreString & "Units", "", myBeltPulley.LengthUnits, 0, Action)
            ' A V-belt pulley records both its pitch diameter and its outside diameter, then its
            ' groove count and belt section.
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", myBeltPulley.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pulley OD", "", myBeltPulley.Pulley_OD.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Grooves", "", myBeltPulley.intNumberOfGrooves.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Belt Section", "", myBeltPulley.Belt_Section.ToString, 0, Action)
            ' Deep Groove is the only flag of this type, and it carries the bln tag like the
            ' sprocket flags.
            SetCustomInfo(objCadPart, PreString & "Deep Groove", "bln", myBeltPulley.Deep_Groove.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", myBeltPulley.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", myBeltPulley.strName, 0, Action)

        ElseIf TypeOf objComponent Is GearBelt Then
            Dim myGearBelt As GearBelt = objComponent
            ' Timing belt pulleys are GearBelt, and V-belt pulleys are BeltPulley. They write
            ' different ProductType strings so the two can be told apart.
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "Gear Belt Pulley", 0, Action)
            SetCustomInfo(objCadPart, PreString & "Units", "", myGearBelt.LengthUnits, 0, Action)
            ' Belt Pitch and Belt Width come first, then the pulley's tooth count and pitch
            ' diameter, all through ToString.
            SetCustomInfo(objCadPart, PreString & "Belt Pitch", "", myGearBelt.Belt_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Belt Width", "", myGearBelt.Belt_Width.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", myGearBelt.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", myGearBelt.Diameter_Pitch.ToString, 0, Action)
            ' Flanged takes its text from Flange_Creation.ToString. Unlike the sprocket and V-belt
            ' flags, it is passed with "" rather than "bln".
            SetCustomInfo(objCadPart, PreString & "Flanged", "", myGearBelt.Flange_Creation.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", myGearBelt.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", myGearBelt.strName, 0, Action)

        ElseIf TypeOf objComponent Is WormGearSet Then
            Dim myWorm As WormGearSet = objComponent
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "WormGearSet", 0, Action)
            SetCustomInfo(objCadPart, PreString & "Units", "", myWorm.LengthUnits, 0, Action)
            ' The worm set writes Gear Standard from its own property, under the same name the
            ' Spur branch uses.
            SetCustomInfo(objCadPart, PreString & "Gear Standard", "", myWorm.Gear_Standard.ToString, 0, Action)
            ' One object supplies both the gear's tooth count and the worm's thread count, so both
            ' land on whichever part is being written.
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", myWorm.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Threads", "", myWorm.intThreads.ToString, 0, Action)
            ' The two diametral pitch values go in without ToString, while the two module values
            ' after them use it.
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch", "", myWorm.Diametral_Pitch, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch Normal", "", myWorm.Diametral_Pitch_Normal, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Module", "", myWorm.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Module Normal", "", myWorm.Module_Normal.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle", "", myWorm.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle Normal", "", myWorm.Pressure_Angle_Normal.ToString, 0, Action)
            ' Enveloping System, DIN 3972 Profile and Gear System are written through ToString
            ' whatever Gear_Standard holds, since nothing here tests it.
            SetCustomInfo(objCadPart, PreString & "Enveloping System", "", myWorm.Enveloping_System.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "DIN 3972 Profile", "", myWorm.DIN_3972_Profile.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Gear System", "", myWorm.Gear_System.ToString, 0, Action)
            ' Gear and worm values are written as separately named pairs, such as Pitch Diameter
            ' Gear and Pitch Diameter Worm, rather than with the mg prefix used for Spur and
            ' Bevel.
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter Gear", "", myWorm.Diameter_Pitch_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter Worm", "", myWorm.Diameter_Pitch_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Lead Gear", "", myWorm.Lead_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Lead Worm", "", myWorm.Lead_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Lead Worm Angle", "", myWorm.Lead_Worm_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Gear", "", myWorm.Addendum_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Dedendum Gear", "", myWorm.Dedendum_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Worm", "", myWorm.Addendum_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Dedendum Worm", "", myWorm.Dedendum_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Whole Depth", "", myWorm.Whole_Depth.ToString, 0, Action)
            ' Each of these two pairs writes one coefficient under two names. Addendum
            ' Modification Wheel and Addendum Modification Coefficient Wheel both read
            ' Addendum_Modification_Coefficient_Wheel, and the worm pair reads
            ' Addendum_Modification_Coefficient_Worm.
            SetCustomInfo(objCadPart, PreString & "Addendum Modification Wheel", "", myWorm.Addendum_Modification_Coefficient_Wheel.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Modification Coefficient Wheel", "", myWorm.Addendum_Modification_Coefficient_Wheel.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Modification Worm", "", myWorm.Addendum_Modification_Coefficient_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Addendum Modification Coefficient Worm", "", myWorm.Addendum_Modification_Coefficient_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Fillet Radius", "", myWorm.Fillet_Radius.ToString, 0, Action)
            ' The three lead entries after Direction Gear repeat values already written. Worm Gear
            ' Lead equals Lead Gear, Lead Worm is the same name and value again, and Worm Lead
            ' Angle equals Lead Worm Angle.
            SetCustomInfo(objCadPart, PreString & "Direction Gear", "", myWorm.Direction_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Worm Gear Lead", "", myWorm.Lead_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Lead Worm", "", myWorm.Lead_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Worm Lead Angle", "", myWorm.Lead_Worm_Angle.ToString, 0, Action)
            ' The worm outside diameter is formatted with strDecimals, like the Spur module,
            ' rather than through a property's ToString.
            SetCustomInfo(objCadPart, PreString & "Worm Outside Diameter", "", Format$(myWorm.dblWormOD, myWorm.strDecimals), 0, Action)
            ' Face Width Gear reads the plain Face_Width property, next to the worm's own Length
            ' Worm.
            SetCustomInfo(objCadPart, PreString & "Length Worm", "", myWorm.Length_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Face Width Gear", "", myWorm.Face_Width.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Gear Outside Diameter", "", myWorm.Gear_Outside_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Contact Ratio", "", myWorm.Contact_Ratio.ToString, 0, Action)
            ' Center Distance comes from the worm set itself, unlike the Spur branch, which reads
            ' its extension from objAPSpurGear.
            SetCustomInfo(objCadPart, PreString & "Center Distance", "", myWorm.Center_Distance.ToString, 0, Action)
            ' Backlash and tooth thickness are written for each member, gear first, then worm.
            SetCustomInfo(objCadPart, PreString & "Backlash Gear", "", myWorm.Backlash_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Backlash Worm", "", myWorm.Backlash_Worm.ToString, 0, Action)
            ' Only Crowning Drop is written for the worm set, with no crowning type or radius.
            SetCustomInfo(objCadPart, PreString & "Crowning Drop", "", myWorm.Crowning_Drop.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Gear", "", myWorm.Tooth_Thickness_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Worm", "", myWorm.Tooth_Thickness_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Compressive Yeild Strength PSI", "", myWorm.Compressive_Yield_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Material", "", myWorm.Material.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Modulus of Elasticity", "", myWorm.Modulus_of_Elasticity_KSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Poissons Ratio", "", myWorm.Poissons_Ratio, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Safe Bending Strength PSI", "", myWorm.Safe_Bending_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Shrinkage Rate", "", myWorm.Shrinkage_Rate, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tensile Strength Ultimate PSI", "", myWorm.Tensile_Strength_Ultimate_PSI, 0, Action)
            ' The pin diameter and the over-3-pins measurement both go in without ToString.
            SetCustomInfo(objCadPart, PreString & "Pin Diameter", "", myWorm.Pin_Diameter, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Over 3 Pins", "", myWorm.Worm_Measurement_Over_3_Pins, 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", myWorm.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", myWorm.strName, 0, Action)

        ElseIf TypeOf objComponent Is SplineExternal Then
            Dim mySplineEXT As SplineExternal = objComponent
            ' For an external spline, the ProductType says whether the part is the spline itself
            ' or a gage. Creating_Model writes "SplineExternal". Any gage choice writes the enum
            ' name instead, so a gage part can be told apart from the spline by this one property.
            Select Case mySplineEXT.Spline_Gages_EXT
                ' Case Else covers every value other than Creating_Model, including any not tested
                ' in the GoNoGo block at the end; each of these gets its enum name as ProductType.
                Case SplineExternal.CADCreatingGoNoGo.Creating_Model
                    SetCustomInfo(objCadPart, PreString & "ProductType", "", "SplineExternal", 0, Action)
                Case Else
                    SetCustomInfo(objCadPart, PreString & "ProductType", "", mySplineEXT.Spline_Gages_EXT.ToString, 0, Action)
            End Select
            SetCustomInfo(objCadPart, PreString & "Units", "", mySplineEXT.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Standard", "", mySplineEXT.Standard.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Root and Fit", "", mySplineEXT.Root_and_Fit.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch", "", mySplineEXT.Pitch_Diametral.ToString, 0, Action)
            ' Diametral Pitch Stub goes in without ToString here, while the internal branch uses
            ' ToString for the same name.
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch Stub", "", mySplineEXT.Pitch_Diametral_Stub, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Circular", "", mySplineEXT.Pitch_Circular.ToString, 0, Action)
            ' Spline Pitch is built as "diametral/stub". Each value is formatted with strDecimals
            ' and then passed through Val, so padding zeros are dropped. For example, 12.000 and
            ' 24.000 give "12/24", and 12.500 and 24.000 give "12.5/24". Val reads only "." as a
            ' decimal separator, so under a culture that formats with ",", the fractional part is
            ' lost.
            SetCustomInfo(objCadPart, PreString & "Spline Pitch", "", Val(Format$(mySplineEXT.dblDiametralPitch, mySplineEXT.strDecimals)).ToString & "/" & Val(Format$(mySplineEXT.dblStubPitch, mySplineEXT.strDecimals)).ToString, 0, Action)
            ' Module is written alongside Spline Pitch and both diametral pitches, whatever
            ' Standard holds.
            SetCustomInfo(objCadPart, PreString & "Module", "", mySplineEXT.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", mySplineEXT.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle", "", mySplineEXT.Pressure_Angle.ToString, 0, Action)
            ' The pitch and base diameters and the four major and minor limits go in without
            ' ToString, while the form diameter between them uses it.
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", mySplineEXT.Diameter_Pitch, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Base Diameter", "", mySplineEXT.Diameter_Base, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter True Involute Form", "", mySplineEXT.Diameter_True_Involute_Form.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Major Maximum", "", mySplineEXT.Diameter_Major_Maximum, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Major Minimum", "", mySplineEXT.Diameter_Major_Minimum, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Minor Maximum", "", mySplineEXT.Diameter_Minor_Maximum, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Minor Minimum", "", mySplineEXT.Diameter_Minor_Minimum, 0, Action)
            ' The external spline writes tooth thickness limits. The internal branch writes space
            ' width in their place under matching Actual, Effective and Basic names.
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Actual Minimum", "", mySplineEXT.Tooth_Thickness_Actual_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Actual Maximum", "", mySplineEXT.Tooth_Thickness_Actual_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Effective Minimum", "", mySplineEXT.Tooth_Thickness_Effective_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Effective Maximum", "", mySplineEXT.Tooth_Thickness_Effective_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tooth Thickness Basic", "", mySplineEXT.Tooth_Thickness_Basic.ToString, 0, Action)
            ' The Length property takes Face_Width, so the spline's length entry is its face
            ' width.
            SetCustomInfo(objCadPart, PreString & "Length", "", mySplineEXT.Face_Width.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pin Diameter", "", mySplineEXT.Pin_Diameter.ToString, 0, Action)
            ' Three over-pins values are written: actual max, actual min and effective max.
            SetCustomInfo(objCadPart, PreString & "Measurement Over Pins Act Max", "", mySplineEXT.Measurement_Over_Pins_Act_Max.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Measurement Over Pins Act Min", "", mySplineEXT.Measurement_Over_Pins_Act_Min.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Measurement Over Pins Eff Max", "", mySplineEXT.Measurement_Over_Pins_Eff_Max.ToString, 0, Action)
            ' Chordal Measurement and its teeth to gage over form one pair, like the Spur span
            ' entries.
            SetCustomInfo(objCadPart, PreString & "Chordal Measurement", "", mySplineEXT.Chordal_Measurement.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Chordal Measurement Teeth to Gage Over", "", mySplineEXT.Chordal_Measurement_Teeth_to_Gage_Over.ToString, 0, Action)
            ' Fillet Radius Minimum reads the plain Fillet_Radius property.
            SetCustomInfo(objCadPart, PreString & "Fillet Radius Minimum", "", mySplineEXT.Fillet_Radius.ToString, 0, Action)
            ' The maximum and minimum chamfer strings are joined with nothing between them, so any
            ' separator or label has to come from the strings themselves.
            SetCustomInfo(objCadPart, PreString & "Chamfer Height", "", mySplineEXT.strMaxSplineChamfer & mySplineEXT.strMinSplineChamfer, 0, Action)
            ' Tolerance Class and Spline Fit Class have JIS counterparts further down. All four
            ' are written for every standard.
            SetCustomInfo(objCadPart, PreString & "Tolerance Class", "", mySplineEXT.Tolerance_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Spline Fit Class", "", mySplineEXT.Spline_Fit_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Form Clearance", "", mySplineEXT.Form_Clearance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Clearance Effective Minimum", "", mySplineEXT.Clearance_Effective_Minimum.ToString, 0, Action)
            ' The DIN and JIS values are written whatever Standard holds, since nothing in this
            ' branch tests it.
            SetCustomInfo(objCadPart, PreString & "Manufacturing Method DIN", "", mySplineEXT.Manufacturing_Method_DIN.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Designation", "", mySplineEXT.Designation.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tolerance Grade", "", mySplineEXT.Tolerance_Grade.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Deviation", "", mySplineEXT.Deviation.ToString, 0, Action)
            ' The property name As comes from the As_ member.
            SetCustomInfo(objCadPart, PreString & "As", "", mySplineEXT.As_.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tact", "", mySplineEXT.Tact.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Teff", "", mySplineEXT.Teff.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "TG", "", mySplineEXT.TG.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tolerance Class JIS", "", mySplineEXT.Tolerance_Class_JIS.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Spline Fit Class JIS", "", mySplineEXT.Spline_Fit_Class_JIS.ToString, 0, Action)
            ' The external minor diameter is formatted with strDecimals and written without a unit
            ' suffix.
            SetCustomInfo(objCadPart, PreString & "Minor Diameter", "", Format$(mySplineEXT.dblMinorDiameter, mySplineEXT.strDecimals), 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", mySplineEXT.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", mySplineEXT.strName, 0, Action)
            ' Only the three gage kinds add the GoNoGo pair. All three use the same two property
            ' names and the same pin diameter, and differ only in which over-pins measurement they
            ' write. The model itself gets neither property.
            If mySplineEXT.Spline_Gages_EXT = SplineExternal.CADCreatingGoNoGo.Go_Composite_Ring_Gage Then
                SetCustomInfo(objCadPart, PreString & "Pin Diameter GoNoGo", "", mySplineEXT.Pin_Diameter_GoNoGo.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Measurement Over Pins GoNoGo", "", mySplineEXT.Measurement_Over_Pins_Go_Composite_Ring.ToString, 0, Action)
            ElseIf mySplineEXT.Spline_Gages_EXT = SplineExternal.CADCreatingGoNoGo.NotGo_Composite_Ring_Gage Then
                SetCustomInfo(objCadPart, PreString & "Pin Diameter GoNoGo", "", mySplineEXT.Pin_Diameter_GoNoGo.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Measurement Over Pins GoNoGo", "", mySplineEXT.Measurement_Over_Pins_NotGo_Composite_Ring.ToString, 0, Action)
            ElseIf mySplineEXT.Spline_Gages_EXT = SplineExternal.CADCreatingGoNoGo.NotGo_Sector_Ring_Gage Then
                SetCustomInfo(objCadPart, PreString & "Pin Diameter GoNoGo", "", mySplineEXT.Pin_Diameter_GoNoGo.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Measurement Over Pins GoNoGo", "", mySplineEXT.Measurement_Over_Pins_NotGo_Sector_Ring.ToString, 0, Action)
            End If


        ElseIf TypeOf objComponent Is SplineInternal Then
            Dim mySplineINT As SplineInternal = objComponent
            ' Same scheme as the external spline: Creating_Model writes "SplineInternal", and a
            ' plug gage writes its enum name.
            Select Case mySplineINT.Spline_Gages_INT
                ' Case Else gives any plug gage its enum name, so the three gage kinds tested at
                ' the end each get a distinct ProductType.
                Case SplineInternal.CADCreatingGoNoGo.Creating_Model
                    SetCustomInfo(objCadPart, PreString & "ProductType", "", "SplineInternal", 0, Action)
                Case Else
                    SetCustomInfo(objCadPart, PreString & "ProductType", "", mySplineINT.Spline_Gages_INT.ToString, 0, Action)
            End Select
            SetCustomInfo(objCadPart, PreString & "Units", "", mySplineINT.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Standard", "", mySplineINT.Standard.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Root and Fit", "", mySplineINT.Root_and_Fit.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch", "", mySplineINT.Pitch_Diametral.ToString, 0, Action)
            ' Here Diametral Pitch Stub goes through ToString, unlike the same name in the
            ' external branch.
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch Stub", "", mySplineINT.Pitch_Diametral_Stub.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pitch Circular", "", mySplineINT.Pitch_Circular.ToString, 0, Action)
            ' Built the same way as the external spline pitch, e.g. 16.000 and 32.000 give
            ' "16/32".
            SetCustomInfo(objCadPart, PreString & "Spline Pitch", "", Val(Format$(mySplineINT.dblDiametralPitch, mySplineINT.strDecimals)).ToString & "/" & Val(Format$(mySplineINT.dblStubPitch, mySplineINT.strDecimals)).ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Module", "", mySplineINT.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", mySplineINT.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle", "", mySplineINT.Pressure_Angle.ToString, 0, Action)
            ' Unlike the external spline, every diameter in this branch is passed through
            ' ToString.
            SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", mySplineINT.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Base Diameter", "", mySplineINT.Diameter_Base.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter True Involute Form", "", mySplineINT.Diameter_True_Involute_Form.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Major Maximum", "", mySplineINT.Diameter_Major_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Major Minimum", "", mySplineINT.Diameter_Major_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Minor Maximum", "", mySplineINT.Diameter_Minor_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Diameter Minor Minimum", "", mySplineINT.Diameter_Minor_Minimum.ToString, 0, Action)
            ' Space Width values take the place of the external Tooth Thickness values, in the
            ' same Actual, Effective and Basic order.
            SetCustomInfo(objCadPart, PreString & "Space Width Actual Minimum", "", mySplineINT.Space_Width_Actual_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Space Width Actual Maximum", "", mySplineINT.Space_Width_Actual_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Space Width Effective Minimum", "", mySplineINT.Space_Width_Effective_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Space Width Effective Maximum", "", mySplineINT.Space_Width_Effective_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Space Width Basic", "", mySplineINT.Space_Width_Basic.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Length", "", mySplineINT.Face_Width.ToString, 0, Action)
            ' The internal spline writes between-pins values where the external one writes
            ' over-pins values, under the same Pin Diameter name.
            SetCustomInfo(objCadPart, PreString & "Pin Diameter", "", mySplineINT.Pin_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Measurement Between Pins Act Max", "", mySplineINT.Measurement_Between_Pins_Act_Max.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Measurement Between Pins Act Min", "", mySplineINT.Measurement_Between_Pins_Act_Min.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Measurement Between Pins Eff Max", "", mySplineINT.Measurement_Between_Pins_Eff_Min.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Chordal Measurement", "", mySplineINT.Chordal_Measurement.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Chordal Measurement Teeth to Gage Over", "", mySplineINT.Chordal_Measurement_Teeth_to_Gage_Over.ToString, 0, Action)
            ' Fillet Radius Minimum again reads Fillet_Radius, as in the external branch.
            SetCustomInfo(objCadPart, PreString & "Fillet Radius Minimum", "", mySplineINT.Fillet_Radius.ToString, 0, Action)
            ' As with the external chamfer, the two corner clearance strings are joined as they
            ' are, with no separator added here.
            SetCustomInfo(objCadPart, PreString & "Corner Clearance", "", mySplineINT.strMaxSplineCornerClearance & mySplineINT.strMinSplineCornerClearance, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tolerance Class", "", mySplineINT.Tolerance_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Spline Fit Class", "", mySplineINT.Spline_Fit_Class.ToString, 0, Action)
            ' The internal spline has no Clearance Effective Minimum entry; Form Clearance is
            ' followed directly by the DIN values.
            SetCustomInfo(objCadPart, PreString & "Form Clearance", "", mySplineINT.Form_Clearance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Manufacturing Method DIN", "", mySplineINT.Manufacturing_Method_DIN.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Designation", "", mySplineINT.Designation.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tolerance Grade", "", mySplineINT.Tolerance_Grade.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Deviation", "", mySplineINT.Deviation.ToString, 0, Action)
            ' The name As is shared with the external spline, but here it is filled from Ae.
            SetCustomInfo(objCadPart, PreString & "As", "", mySplineINT.Ae.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tact", "", mySplineINT.Tact.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Teff", "", mySplineINT.Teff.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "TG", "", mySplineINT.TG.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Tolerance Class JIS", "", mySplineINT.Tolerance_Class_JIS.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Spline Fit Class JIS", "", mySplineINT.Spline_Fit_Class_JIS.ToString, 0, Action)
            ' Unlike the external spline's Minor Diameter, this value has LengthUnits appended to
            ' the formatted number, so the property holds text such as a number followed by the
            ' unit string.
            SetCustomInfo(objCadPart, PreString & "Minor Diameter", "", Format$(mySplineINT.dblMinorDiameter, mySplineINT.strDecimals) & mySplineINT.LengthUnits, 0, Action)
            ' Blank Diameter has no counterpart in the external spline branch.
            SetCustomInfo(objCadPart, PreString & "Blank Diameter", "", mySplineINT.Blank_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "InternalID", "", mySplineINT.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", mySplineINT.strName, 0, Action)
            ' The three plug gages write the same two GoNoGo names, each with its own over-pins
            ' value. The internal spline model writes neither.
            If mySplineINT.Spline_Gages_INT = SplineInternal.CADCreatingGoNoGo.Go_Composite_Plug_Gage Then
                SetCustomInfo(objCadPart, PreString & "Pin Diameter GoNoGo", "", mySplineINT.Pin_Diameter_GoNoGo.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Measurement Over Pins GoNoGo", "", mySplineINT.Measurement_Over_Pins_Go_Composite_Plug.ToString, 0, Action)
            ElseIf mySplineINT.Spline_Gages_INT = SplineInternal.CADCreatingGoNoGo.NotGo_Composite_Plug_Gage Then
                SetCustomInfo(objCadPart, PreString & "Pin Diameter GoNoGo", "", mySplineINT.Pin_Diameter_GoNoGo.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Measurement Over Pins GoNoGo", "", mySplineINT.Measurement_Over_Pins_NotGo_Composite_Plug.ToString, 0, Action)
            ElseIf mySplineINT.Spline_Gages_INT = SplineInternal.CADCreatingGoNoGo.NotGo_Sector_Plug_Gage Then
                SetCustomInfo(objCadPart, PreString & "Pin Diameter GoNoGo", "", mySplineINT.Pin_Diameter_GoNoGo.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Measurement Over Pins GoNoGo", "", mySplineINT.Measurement_Over_Pins_NotGo_Sector_Plug.ToString, 0, Action)
            End If


        ElseIf TypeOf objComponent Is ACMEScrewThreadSet Then
            Dim myAcme As ACMEScrewThreadSet = objComponent
            ' Inside the With block, the leading-dot members and the myAcme members are the same
            ' object.
            With myAcme
                ' strPostString is appended straight to "ACME" with no separator, so the caller
                ' supplies any spacing or label. An empty string leaves just "ACME".
                SetCustomInfo(objCadPart, PreString & "ProductType", "", "ACME" & strPostString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Units", "", myAcme.LengthUnits, 0, Action)
                ' ACME writes no mg values; the screw and nut values all come from this one
                ' object.
                SetCustomInfo(objCadPart, PreString & "ACME Standard", "", .ACME_Standard.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "ACME Class", "", .ACME_Class.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Coefficient Addendum", "", .Coefficient_Addendum.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Hand Direction", "", .Hand_Direction.ToString, 0, Action)
                ' Pitch and Number of Starts are written as separate entries, and no lead entry is
                ' written for the thread.
                SetCustomInfo(objCadPart, PreString & "Pitch", "", .Pitch.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Number of Starts", "", .Number_of_Starts.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Length Screw", "", .Length_Screw.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", .Pitch_Diameter.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Screw Outside Diameter", "", .Screw_Outside_Diameter.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Basic Thread Height", "", .Basic_Thread_Height.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Basic Thread Thickness", "", .Basic_Thread_Thickness.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Nut Inside Diameter", "", .Nut_Inside_Diameter.ToString, 0, Action)
                ' Length Nut and Diameter Nut Blank describe the nut body, next to Length Screw
                ' and Screw Outside Diameter above.
                SetCustomInfo(objCadPart, PreString & "Length Nut", "", .Length_Nut.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Diameter Nut Blank", "", .Diameter_Nut_Blank.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Angle of Thread", "", .Angle_of_Thread.ToString, 0, Action)
                ' The three allowances on pitch, minor and major diameter come before the twelve
                ' limit diameters.
                SetCustomInfo(objCadPart, PreString & "Allowance on Pitch Diameter", "", .Allowance_on_Pitch_Diameter.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Allowance on Minor Diameter", "", .Allowance_on_Minor_Diameter.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Allowance on Major Diameter", "", .Allowance_on_Major_Diameter.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Addendum", "", .Addendum.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Dedendum", "", .Dedendum.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Basic Tooth Height", "", .Basic_Tooth_Height.ToString, 0, Action)
                ' The external limits run major, pitch and minor, each max then min. The internal
                ' ones after them list min before max.
                SetCustomInfo(objCadPart, PreString & "Major Diameter Max Ext", "", .Major_Diameter_Max_Ext.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Major Diameter Min Ext", "", .Major_Diameter_Min_Ext.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter Max Ext", "", .Pitch_Diameter_Max_Ext.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter Min Ext", "", .Pitch_Diameter_Min_Ext.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Minor Diameter Max Ext", "", .Minor_Diameter_Max_Ext.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Minor Diameter Min Ext", "", .Minor_Diameter_Min_Ext.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Major Diameter Min Int", "", .Major_Diameter_Min_Int.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Major Diameter Max Int", "", .Major_Diameter_Max_Int.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter Min Int", "", .Pitch_Diameter_Min_Int.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter Max Int", "", .Pitch_Diameter_Max_Int.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Minor Diameter Min Int", "", .Minor_Diameter_Min_Int.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Minor Diameter Max Int", "", .Minor_Diameter_Max_Int.ToString, 0, Action)
                ' InternalID and Name use the With-block shortcut, so they read myAcme as well.
                SetCustomInfo(objCadPart, PreString & "InternalID", "", .strInternalID, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Name", "", .strName, 0, Action)

            End With

        ElseIf TypeOf objComponent Is CycloidalSet Then
            Dim myCycPump As CycloidalSet = objComponent
            With myCycPump
                ' Same suffix rule as ACME: "CYCLOIDAL" followed directly by strPostString.
                SetCustomInfo(objCadPart, PreString & "ProductType", "", "CYCLOIDAL" & strPostString, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Units", "", myCycPump.LengthUnits, 0, Action)
                SetCustomInfo(objCadPart, PreString & "InternalID", "", .strInternalID, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Name", "", .strName, 0, Action)
                ' Every cycloidal dimension goes in without ToString.
                SetCustomInfo(objCadPart, PreString & "Bore", "", .Bore, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pitch Diameter", "", .Pitch_Diameter, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Pin Diameter", "", .Pin_Diameter, 0, Action)
                ' The property named Lobes reads Number_of_Lobes. r1 and r2 keep their member
                ' names as property names.
                SetCustomInfo(objCadPart, PreString & "Lobes", "", .Number_of_Lobes, 0, Action)
                SetCustomInfo(objCadPart, PreString & "r1", "", .r1, 0, Action)
                SetCustomInfo(objCadPart, PreString & "r2", "", .r2, 0, Action)
                SetCustomInfo(objCadPart, PreString & "Thickness", "", .Thickness, 0, Action)
            End With
        ElseIf TypeOf objComponent Is Elliptical Then
            Dim myEliGear As Elliptical = objComponent
            ' Same suffix rule: "ELLIPTICAL" followed directly by strPostString.
            SetCustomInfo(objCadPart, PreString & "ProductType", "", "ELLIPTICAL" & strPostString, 0, Action)
            ' The elliptical branch writes InternalID and Name first, and Units near the end,
            ' after Bore.
            SetCustomInfo(objCadPart, PreString & "InternalID", "", myEliGear.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Name", "", myEliGear.strName, 0, Action)
            ' All the elliptical numbers except Number of Teeth go in without ToString.
            SetCustomInfo(objCadPart, PreString & "Diametral Pitch", "", myEliGear.Pitch_Diametral, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Module", "", myEliGear.Module_, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Circular Pitch", "", myEliGear.Pitch_Circular, 0, Action)
            ' Pitch Curve Length reads Pitch_Length_of_Curve.
            SetCustomInfo(objCadPart, PreString & "Pitch Curve Length", "", myEliGear.Pitch_Length_of_Curve, 0, Action)
            ' Major Outside Radius is written here and again as the last entry of the branch, both
            ' times from Major_Outside_Radius.
            SetCustomInfo(objCadPart, PreString & "Major Outside Radius", "", myEliGear.Major_Outside_Radius, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Minor Outside Radius", "", myEliGear.Minor_Outside_Radius, 0, Action)
            ' The pitch radii are written as Major Pitch Radius and Minor Pitch Radius but are
            ' read from Major_Radius and Minor_Radius.
            SetCustomInfo(objCadPart, PreString & "Major Pitch Radius", "", myEliGear.Major_Radius, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Minor Pitch Radius", "", myEliGear.Minor_Radius, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Number of Teeth", "", myEliGear.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Thickness", "", myEliGear.Thickness, 0, Action)
            ' These go out as Addendum Coefficient and Clearance Coefficient, with the word order
            ' reversed from the Spur names Coefficient Addendum and Coefficient Clearance.
            SetCustomInfo(objCadPart, PreString & "Addendum Coefficient", "", myEliGear.Coefficient_Addendum, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Clearance Coefficient", "", myEliGear.Coefficient_Clearance, 0, Action)
            ' Backlash is the component's own value; no mate value is written for elliptical
            ' gears.
            SetCustomInfo(objCadPart, PreString & "Backlash", "", myEliGear.Backlash, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Pressure Angle", "", myEliGear.Pressure_Angle, 0, Action)
            ' Bore is written only for the cycloidal and elliptical types in this method.
            SetCustomInfo(objCadPart, PreString & "Bore", "", myEliGear.Bore, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Units", "", myEliGear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString & "Major Outside Radius", "", myEliGear.Major_Outside_Radius, 0, Action)
            ' This only clears the local variable; the object passed in as objComponent is not
            ' affected.
            myEliGear = Nothing
        End If

        ' Puts back the decimal setting that was saved on entry. There is no Try/Finally, so if
        ' any write above throws, this line is skipped and the option stays at Normal.
        objOptions.Decimal_Places = save_decimal_places

    End Sub

End Module
