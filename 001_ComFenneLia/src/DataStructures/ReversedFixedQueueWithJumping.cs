/*
 * Keeps a bounded history with no duplicates, in which the most recently added or reused item is
 * the top. Peek, Contains and both string views enumerate it newest to oldest, through a private
 * enumerator over a snapshot. Enqueue evicts the oldest item when the queue is full, and it moves
 * an existing equal item to the top rather than adding it again. JumpToPeek does the same by
 * position.
 */
using System;
using System.Collections;

namespace Com.FenneLia.DataStructures
{
	[Serializable]
	public class ReversedFixedQueueWithJumping : Queue
	{
		private const string separator = "_x_PAP_DC60B718_x_";

		private const string threeDots = "...";
		
		private int fixedCapacity;
		private int threeDotsLength = threeDots.Length;
		private int maxLengthOfShortenedString = 52;


		public ReversedFixedQueueWithJumping(int fixedCapacity)
			: base(fixedCapacity)
		{
			this.fixedCapacity = fixedCapacity;
		}

		public int FixedCapacity
		{
			get
			{
				return this.fixedCapacity;
			}
		}

		public string ShortenedConcatString
		{
			get
			{
				string s = "";
				string s2;
				foreach (object o in this)
				{
					s2 = o.ToString();
					if (s2.Length >= maxLengthOfShortenedString)
					{
						// Strings at least the limit long are cut to the limit minus three
						// characters, plus "...". With the default 52, a 60-character item becomes
						// 49 characters and the dots, 52 in all.
						s2 = s2.Substring(0, maxLengthOfShortenedString - threeDotsLength) + threeDots;
					}
					s += s2 + separator;
				}
				return s;
			}
		}

		public string[] StringArray
		{
			get
			{
				string[] array = new string[this.Count];
				int i = 0;
				foreach (object obj in this)
				{
					array[i++] = obj.ToString();
				}
				return array;
			}
		}

		public int MaxLengthOfShortenedString
		{
			get
			{
				return maxLengthOfShortenedString;
			}
			set
			{
				maxLengthOfShortenedString = value;
			}
		}

		/// <summary>
		/// Rebuilds the queue from a copy, skipping each item equal to obj, then adds obj last.
		/// That makes obj the newest entry, so Peek returns it.
		/// </summary>
		private void PutOnPeek(object obj)
		{
			Queue queue = (Queue)this.Clone();
			this.Clear();
			foreach (object item in queue)
			{
				if (!obj.Equals(item))
				{
					base.Enqueue(item);
				}
			}
			base.Enqueue(obj);
		}

		
		public override IEnumerator GetEnumerator()
		{
			return new ReversedFixedQueueEnumerator(this);
		}
		
		
		private class ReversedFixedQueueEnumerator : IEnumerator
		{			
			object[] reversedArray;

			int pos = -1;

			int count;


			public ReversedFixedQueueEnumerator(ReversedFixedQueueWithJumping rfqwj)
			{			
				count = rfqwj.Count;
				// ToArray lists items oldest first, so Current and GetIndexOf read from the end.
				// Index 0 is the newest item.
				reversedArray = rfqwj.ToArray();
			}

			public bool MoveNext()
			{
				if (++pos >= count)				
				{
					pos = -1;
					return false;
				}
				return true;
			}

			public void Reset()
			{
				pos = -1;
			}

			public object Current
			{
				get
				{
					if (pos == -1)
					{
						throw new InvalidOperationException();
					}					
					return reversedArray[count - 1 - pos];					
				}
			}

			public object GetIndexOf(int index)
			{
				return reversedArray[count - 1 - index];
			}
		}


		
		public override object Peek()
		{
			foreach (object o in this)
			{
				return o;
			}
			return null;
		}


		public override bool Contains(object obj)
		{
			bool found = false;
			foreach (object o in this)
			{
				if (obj.Equals(o))
				{
					found = true;
				}
			}			
			return found;
		}
		

		public override void Enqueue(object obj)
		{
			if (!Contains(obj))
			{
				// With capacity 3 holding A, B, C (A oldest), adding D evicts A and leaves B, C,
				// D.
				if (Count >= fixedCapacity)
				{
					base.Dequeue();
				}
				base.Enqueue(obj);
			}
			else if (!obj.Equals(Peek()))
			{
				PutOnPeek(obj);
			}

			if (Count > fixedCapacity)
			{
				throw new Exception("ReversedFixedQueueWithJumping: too many objects in the queue!");
			}

		}


		public override object Dequeue()
		{
			throw new Exception("ReversedFixedQueueWithJumping: Dequeue operation not supported!");
		}

		public object JumpToPeek(int indexToJumpFrom)
		{
			if (indexToJumpFrom == 0) // always null
			{
				return null;
			}	
			
			// After adding A, B, C, index 2 picks A and moves it to the top, so enumeration gives
			// A, C, B.
			ReversedFixedQueueEnumerator enumerator = (ReversedFixedQueueEnumerator)this.GetEnumerator();
			object obj = enumerator.GetIndexOf(indexToJumpFrom);
			PutOnPeek(obj);
			return obj;
		}
	}
}
