' Wraps one EC2 instance together with the client account used to reach it. It provides display
' helpers for the instance's name, security groups and type. SetInstanceInfo fills Storage using
' the instance ID and that account. The shared StartStopInstance issues a start or stop and
' reports whether EC2 moved the instance into the expected transition state.
Imports Amazon.EC2
Imports Amazon.EC2.Model

Public Class SwAwsInstanceInfo

  Private AWSClientInfo As SwAwsClient = Nothing

  Public Property Instance As Amazon.EC2.Model.Instance = Nothing
  Public Property Storage As New SwAwsAutoScalingStorage

  Public Sub New(ByVal instance As Amazon.EC2.Model.Instance, awsClientInfo As SwAwsClient)
    AWSClientInfo = awsClientInfo
    Me.Instance = instance
  End Sub

  Public Sub SetInstanceInfo()
    If Instance Is Nothing Then Exit Sub
    Storage.GetStorageInfoFromID(Instance.InstanceId, AWSClientInfo)
  End Sub

  Public Function GetInstanceName() As String

    If Instance Is Nothing Then Return String.Empty

    Try
      ' this is the instances "label" in AWS console. it is represented as a tag, not exactly. a tag with the builtin key "name"
      Return (From o As Tag In Instance.Tags Where o.Key = "Name").FirstOrDefault?.Value
    Catch ex As Exception
      ' couldn't find the instances label... don't do anything
    End Try

    Return String.Empty

  End Function

  ''' <summary>
  ''' Builds one "name [id]" line per security group, joined by newlines. It returns empty when
  ''' there is no instance or no groups.
  ''' </summary>
  Public Function GetSecurityGroupsDisplay() As String

    Dim strResult As String = String.Empty

    If Instance IsNot Nothing AndAlso Instance.SecurityGroups IsNot Nothing Then
      For Each Item As GroupIdentifier In Instance.SecurityGroups
        If strResult <> String.Empty Then strResult &= vbNewLine
        strResult &= String.Format("{0} [{1}]", Item.GroupName, Item.GroupId)
      Next
    End If

    Return strResult

  End Function

  Public Function GetInstanceTypeDisplay() As String

    If Instance IsNot Nothing AndAlso Instance.InstanceType IsNot Nothing Then Return Instance.InstanceType.ToString

    Return String.Empty

  End Function

  ''' <summary>
  ''' Updates the passed instance's State from the first entry of the response. It returns True only
  ''' when the new code equals 0 (pending) after a start or 64 (stopping) after a stop.
  ''' </summary>
  Shared Async Function StartStopInstance(instance As Amazon.EC2.Model.Instance, awsClientInfo As SwAwsClient, Optional boolDoStart As Boolean = True) As Threading.Tasks.Task(Of Boolean)

    Dim ec2Client As AmazonEC2Client = SwAwsCommon.GetClient(Of AmazonEC2Client)(awsClientInfo)
    ' -1 matches no EC2 state code, so a Nothing response leads to False.
    Dim targetstate As Integer = -1

    If boolDoStart Then

      Dim resp As StartInstancesResponse = Await ec2Client.StartInstancesAsync(New StartInstancesRequest({instance.InstanceId}.ToList))
      If resp IsNot Nothing Then
        instance.State.Code = resp.StartingInstances(0).CurrentState.Code
        instance.State.Name = resp.StartingInstances(0).CurrentState.Name
        targetstate = 0
      End If

    Else

      Dim resp As StopInstancesResponse = Await ec2Client.StopInstancesAsync(New StopInstancesRequest({instance.InstanceId}.ToList))
      If resp IsNot Nothing Then
        instance.State.Code = resp.StoppingInstances(0).CurrentState.Code
        instance.State.Name = resp.StoppingInstances(0).CurrentState.Name
        targetstate = 64
      End If

    End If

    ' An instance that is already running or stopped reports that state instead, so this can
    ' return False even when the call succeeded.
    If instance.State.Code = targetstate Then Return True

    Return False

  End Function

End Class
