Imports Amazon
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports Amazon.Runtime

Public Class SwAwsCommon
  ''' <summary>
  ''' A service client of type T signed with the account's key pair, in the account's region.
  ''' </summary>
  Public Shared Function GetClient(Of T As AmazonServiceClient)(awsClientInfo As SwAwsClient) As T
    Dim credentials As New BasicAWSCredentials(awsClientInfo.AWSKey, awsClientInfo.AWSPrivateKey)
    Return CType(Activator.CreateInstance(GetType(T), credentials, RegionEndpoint.GetBySystemName(awsClientInfo.Region)), T)
  End Function
End Class

''' <summary>
''' The EBS volumes attached to one instance.
''' </summary>
Public Class SwAwsAutoScalingStorage
  Public Property Volumes As New List(Of Volume)

  Public Sub GetStorageInfoFromID(strInstanceId As String, awsClientInfo As SwAwsClient)
    Dim ec2Client As AmazonEC2Client = SwAwsCommon.GetClient(Of AmazonEC2Client)(awsClientInfo)
    Dim request As New DescribeVolumesRequest With {.Filters = New List(Of Filter) From {New Filter("attachment.instance-id", New List(Of String) From {strInstanceId})}}
    Dim resp As DescribeVolumesResponse = Threading.Tasks.Task.Run(Function() ec2Client.DescribeVolumesAsync(request)).Result
    Volumes = If(resp?.Volumes, New List(Of Volume))
  End Sub

  Public Function GetStorageDisplay() As String
    Return String.Join(vbNewLine, From v As Volume In Volumes Select String.Format("{0} GB {1} [{2}]", v.Size, v.VolumeType, v.VolumeId))
  End Function
End Class

Public Class SwAwsUctClientInstance
  Inherits UserControl

  ''' <summary>
  ''' Saves the client file; returns False with strError set on failure.
  ''' </summary>
  Public Delegate Function AWSSaveAction(ByRef strError As String) As Boolean
End Class
